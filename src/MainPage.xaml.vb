' Code-behind for the main page. The constructor gives the map control its credentials after
' InitializeComponent creates it, and the back button hides the embedded frame instead of
' navigating.
Imports Bing.Maps
Imports Windows.UI.Core
Imports Windows.Foundation
Imports Windows.Devices.Geolocation
Imports Windows.System.Display
Imports Windows.UI.Xaml.Controls.Maps
Imports Windows.Storage
Imports Windows.ApplicationModel
Imports Windows.Web.Syndication
Imports Windows.Data.Xml
Imports System.Xml.Linq
Imports Windows.UI.Xaml
Imports System.Threading.Tasks.Task
Imports Windows.Web.Http
Imports Windows.UI.Xaml.Controls
Imports Windows.UI
Imports Windows.UI.Xaml.Input
''' <summary>
'''このページの概要
'''Visual Studio のテンプレートで定義されている基本ページ アイテムの詳細については、
'''http://go.microsoft.com/fwlink/?LinkId=234238 を参照してください
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page
    'CoreDispatcher。
    Dim myCoreDispatcher As CoreDispatcher
    Private Const AppID As String = "YOUR_BING_MAPS_KEY"
    Dim xmldoc As XElement
    Dim no As Integer = 0
    Public Sub New()
        InitializeComponent()
        ' This must come after InitializeComponent, because myMap exists only once the XAML is
        ' loaded.
        myMap.Credentials = AppID
    End Sub

    Private Sub backButton_Click(sender As Object, e As RoutedEventArgs) Handles backButton.Click
        ' Collapsing only hides myFrame, and its content and navigation history stay as they were.
        myFrame.Visibility = Windows.UI.Xaml.Visibility.Collapsed
    End Sub
End Class
