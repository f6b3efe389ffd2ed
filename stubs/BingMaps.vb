' Stand-in for the Bing Maps SDK's map control: an element that draws nothing.
Namespace Bing.Maps
    Public Class Map
        Inherits Windows.UI.Xaml.FrameworkElement
        Public Property Credentials As String
    End Class
End Namespace
