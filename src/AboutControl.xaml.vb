' User control for the About panel; its back action closes the hosting popup and reopens the
' system settings pane.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives

Public NotInheritable Class AboutControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitializeControl()
        InitializeComponent()
    End Sub

    Private Sub GoBack(sender As Object, e As RoutedEventArgs)
        ' Assumes the parent is a Popup; any other parent makes this cast throw.
        CType(Me.Parent, Popup).IsOpen = False
        Windows.UI.ApplicationSettings.SettingsPane.Show()
    End Sub

    Private Sub HyperlinkButton_Click_1(sender As Object, e As RoutedEventArgs)

    End Sub

End Class
