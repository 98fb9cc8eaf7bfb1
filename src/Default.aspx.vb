Partial Class _Default
    Inherits System.Web.UI.Page

End Class
