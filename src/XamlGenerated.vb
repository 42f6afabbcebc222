' What the XAML compiler generates on Windows for the three .xaml files.

<CompilerServices.DesignerGenerated>
Partial Class App
    Shared Sub Main()
        ' The host calls this factory once, ignoring its argument, and keeps the returned App as
        ' Application.Current.
        Application.Start(Function(p) New App())
    End Sub

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub
End Class

<CompilerServices.DesignerGenerated>
Partial Class MainPage
    Friend WithEvents searchTextBox As Controls.TextBox
    Friend WithEvents OkButton As Controls.Button
    Friend WithEvents myMap As Bing.Maps.Map

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class

Partial Class AboutControl
    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///AboutControl.xaml"))
    End Sub
End Class
