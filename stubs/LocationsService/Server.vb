' Stand-in of the Bing Maps REST Locations service, which can't be reached from here: answers on this
' machine, in the service's XML form, with the places of places.txt whose name holds the query.

Public Module Server
    Sub Main()
        Start()
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Listens on the address of the app's LocationsUrl setting and answers in the background.</summary>
    Public Sub Start()
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://localhost:5080/REST/v1/Locations/")
        listener.Start()
        Task.Run(Sub()
                     Do
                         Answer(listener.GetContext())
                     Loop
                 End Sub)
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        Dim ns As XNamespace = "http://schemas.microsoft.com/search/local/ws/rest/v1"
        Dim query As String = context.Request.QueryString("q")
        Dim places = From line In IO.File.ReadAllLines(AppContext.BaseDirectory & "places.txt")
                     Let f = line.Split(" "c)
                     Where query <> "" AndAlso f(0).Contains(query)
                     Select New XElement(ns + "Location", New XElement(ns + "Name", f(0)),
                         New XElement(ns + "Point", New XElement(ns + "Latitude", f(1)), New XElement(ns + "Longitude", f(2))))
        Call New XElement(ns + "Response", places).Save(context.Response.OutputStream)
        context.Response.Close()
    End Sub
End Module
