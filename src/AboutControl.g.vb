' What the XAML compiler generates for AboutControl.xaml.
Partial Class AboutControl
    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///AboutControl.xaml"))
    End Sub
End Class
