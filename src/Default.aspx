<%@ Page Language="C#" AutoEventWireup="false" Inherits="_Default" %>
<%@ Register TagPrefix="uc" TagName="GeoLocation" Src="~/Controls/geolocation.ascx" %>
<html>
<head id="Head1" runat="server"><title>GeoLocation</title></head>
<body>
<form id="form1" runat="server">
<uc:GeoLocation ID="GeoLocation1" runat="server" />
</form>
</body>
</html>
