Public Partial Class Page_2
    Inherits System.Web.UI.Page

End Class
