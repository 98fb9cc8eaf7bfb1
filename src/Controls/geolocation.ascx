<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_GeoLocation" %>
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<asp:Timer ID="Timer1" runat="server" Interval="1000" />
<asp:Label ID="Label1" runat="server" />
<script>
navigator.geolocation.getCurrentPosition(function (p) {
    fetch("/reverse?format=json&lat=" + p.coords.latitude + "&lon=" + p.coords.longitude)
        .then(function (r) { return r.json(); })
        .then(function (j) { document.cookie = "cityname=" + j.address.city; });
});
</script>
