' Content for a settings-pane flyout hosted in a Popup. Going back closes the hosting popup and
' reopens the system settings pane, and the link asks the App to open the privacy policy.
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Popups
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives

''' <summary>
'''このページの概要
'''Visual Studio のテンプレートで定義されている基本ページ アイテムの詳細については、
'''http://go.microsoft.com/fwlink/?LinkId=234238 を参照してください
''' </summary>
Public NotInheritable Class AboutControl
    Inherits UserControl

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub Reload()
        Me.InitializeComponent()
    End Sub
#Region " 設定画面 "

    Private Sub GoBack(sender As Object, e As RoutedEventArgs)
        ' This cast assumes the parent is a Popup, as ShowAbout in App arranges; under any other
        ' parent it throws.
        CType(Me.Parent, Popup).IsOpen = False
        SettingsPane.Show()
    End Sub

#End Region

    Private Sub HyperlinkButton_Click_1(sender As Object, e As RoutedEventArgs)
        CType(Application.Current, App).PrivacyPolicyShow()
    End Sub

End Class
