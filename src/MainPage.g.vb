' What the XAML compiler generates for MainPage.xaml.
Partial Class MainPage
    Friend WithEvents myMap As Bing.Maps.Map
    Friend WithEvents myFrame As Frame
    Friend WithEvents backButton As Button

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class
