<%@ WebHandler Class="HandlerWithSessionStateVB" %>
