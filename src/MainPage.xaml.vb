Imports Bing.Maps
Imports System.Net.Http
Imports Windows.UI.Popups
Imports Windows.UI.Xaml.Controls

''' <summary>
''' それ自体で使用できる空白ページまたはフレーム内に移動できる空白ページ。
''' </summary>
Partial Public NotInheritable Class MainPage
    Inherits Page

    Private _image As String

    ''' <summary>
    ''' 入力された場所を Bing Maps の Locations サービスで探し、地図の中心をそこに移します。
    ''' </summary>
    Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' Escaping keeps spaces and symbols inside the q parameter, o=xml asks for the XML answer
        ' parsed below, and the map's credentials serve as the key.
        Dim url As String = Application.Current.Resources("LocationsUrl") & "?q=" & Uri.EscapeDataString(searchTextBox.Text) & "&o=xml&key=" & myMap.Credentials
        Dim answer As XDocument = XDocument.Parse(Await New HttpClient().GetStringAsync(url))
        ' Every response element is in this namespace, so names without it would match nothing.
        Dim ns As XNamespace = "http://schemas.microsoft.com/search/local/ws/rest/v1"
        ' FirstOrDefault gives Nothing when no Location holds a Point, so no results show the
        ' message instead.
        Dim point As XElement = answer.Descendants(ns + "Location").Elements(ns + "Point").FirstOrDefault()
        If point Is Nothing Then
            Await New MessageDialog("場所が見つかりませんでした。").ShowAsync()
        Else
            ' Zoom level 12 is used for each found place.
            myMap.SetView(New Location(point.Element(ns + "Latitude"), point.Element(ns + "Longitude")), 12)
        End If
    End Sub

End Class
