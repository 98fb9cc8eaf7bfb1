' Stand-in for the online reverse geocoding service, which can't be had here:
' /reverse?lat=…&lon=… answers {"address":{"city":"…"}} with the city of its table nearest to that position.
Module Program
    ReadOnly Cities As (Name As String, Lat As Double, Lon As Double)() = {
        ("Paris", 48.857, 2.352), ("Berlin", 52.52, 13.405), ("Madrid", 40.417, -3.704),
        ("Rome", 41.903, 12.496), ("London", 51.507, -0.128)}

    Sub Main()
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:5000/")
        listener.Start()
        Do
            Dim context = listener.GetContext()
            Dim lat = Val(context.Request.QueryString("lat")), lon = Val(context.Request.QueryString("lon"))
            Dim city = Cities.OrderBy(Function(c) (c.Lat - lat) ^ 2 + ((c.Lon - lon) * Math.Cos(lat * Math.PI / 180)) ^ 2).First().Name
            Dim body = Text.Encoding.UTF8.GetBytes("{""address"":{""city"":""" & city & """}}")
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(body)
            context.Response.Close()
        Loop
    End Sub
End Module
