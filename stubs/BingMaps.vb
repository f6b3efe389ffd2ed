' Stand-in for the Bing Maps SDK's map control: an element that draws nothing.
Namespace Bing.Maps
    Public Class Map
        Inherits Windows.UI.Xaml.FrameworkElement
    End Class
End Namespace
