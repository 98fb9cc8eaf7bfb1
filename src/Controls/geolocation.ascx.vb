' Shows the HTML-encoded "cityname" cookie in a label, polling on a timer that each page load
' re-enables and that stops once the label has text.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Controls_GeoLocation
    Inherits System.Web.UI.UserControl

    Protected Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        If Request.Cookies("cityname") IsNot Nothing Then
            Label1.Text = Server.HtmlEncode(Request.Cookies("cityname").Value)
        End If

        ' An empty cookie value leaves the label empty, so the timer keeps running.
        If Label1.Text <> String.Empty Then
            Timer1.Enabled = False
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Timer1.Enabled = True
    End Sub

End Class
