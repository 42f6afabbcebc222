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

End Class
