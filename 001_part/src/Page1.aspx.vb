Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BE
Imports BL



#Disable Warning BC42105 ' פונקציה אינה מחזירה ערך בכל נתיבי קוד בפונקציית מסייעת
Public Partial Class Page1
    Inherits System.Web.UI.Page
End Class
#Enable Warning BC42105 ' פונקציה אינה מחזירה ערך בכל נתיבי קוד בפונקציית מסייעת
