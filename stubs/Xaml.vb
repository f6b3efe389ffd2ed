' Stand-in for the Windows Runtime's XAML framework (Windows.UI.Xaml, its Controls and Primitives,
' Windows.Foundation.Rect): the element tree that the app builds, with the members it calls, and a
' reader that builds a page's tree from its .xaml file. Nothing is drawn.
Imports System.IO
Imports System.Reflection
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives

Namespace Windows.Foundation
    Public Structure Rect
        Public Width As Double
        Public Height As Double
    End Structure
End Namespace

Namespace Windows.UI.Xaml
    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs
    End Class

    Public Delegate Sub RoutedEventHandler(sender As Object, e As RoutedEventArgs)

    Public Class DependencyProperty
    End Class

    Public Class DependencyObject
        Private ReadOnly values As New Dictionary(Of DependencyProperty, Object)

        Public Sub SetValue(dp As DependencyProperty, value As Object)
            values(dp) = value
        End Sub

        Public Function GetValue(dp As DependencyProperty) As Object
            ' A property that was never set gives Nothing here, whereas Windows returns that
            ' property's default value.
            Return If(values.ContainsKey(dp), values(dp), Nothing)
        End Function
    End Class

    Public Class FrameworkElement
        Inherits DependencyObject
        Public Property Name As String = ""
        Public Property Width As Double
        Public Property Height As Double
        Public Property Visibility As Visibility
        Public Property Parent As DependencyObject

        ' The elements directly below this one.
        Friend Function Items() As IEnumerable(Of FrameworkElement)
            If TypeOf Me Is Panel Then Return CType(Me, Panel).Children
            Dim c = If(TryCast(Me, Popup)?.Child, TryCast(TryCast(Me, ContentControl)?.Content, FrameworkElement))
            Return If(c Is Nothing, {}, {c})
        End Function

        ' This element and all below it.
        Friend Iterator Function All() As IEnumerable(Of FrameworkElement)
            Yield Me
            For Each c In Items()
                For Each e In c.All()
                    Yield e
                Next
            Next
        End Function

        Public Function FindName(name As String) As Object
            Return All().FirstOrDefault(Function(e) e.Name = name)
        End Function
    End Class

    Public Class Window
        Public Shared Property Current As Window
        Public Property Content As FrameworkElement
        ''' <summary>
        ''' Fixed at 1366 by 768 here, while Windows reports the window's actual size.
        ''' </summary>
        Public ReadOnly Property Bounds As New Windows.Foundation.Rect With {.Width = 1366, .Height = 768}
        Friend ReadOnly Popups As New List(Of Popup)
        Friend ReadOnly Pane As New ApplicationSettings.SettingsPane()

        ''' <summary>
        ''' Does nothing here, while Windows shows and focuses the window.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Partial Public Class Application
        Public Shared Property Current As Application

        Public Sub New()
            Current = Me
        End Sub

        ' Reads the .xaml file from the app's folder and builds its tree onto the component.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim file = Path.Combine(AppContext.BaseDirectory, resourceLocator.AbsolutePath.TrimStart("/"c))
            Build(component, XDocument.Load(file).Root, component)
        End Sub

        Private Shared Sub Build(element As Object, tag As XElement, component As Object)
            Const Members = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            For Each a In tag.Attributes()
                Dim name = a.Name.LocalName
                If a.Name = XName.Get("Name", "http://schemas.microsoft.com/winfx/2006/xaml") Then
                    element.Name = a.Value
                    component.GetType().GetProperty(a.Value, Members)?.SetValue(component, element)
                    component.GetType().GetField(a.Value, Members)?.SetValue(component, element)
                ElseIf a.Name.Namespace = XNamespace.None Then
                    Dim ev = element.GetType().GetEvent(name)
                    Dim p = element.GetType().GetProperty(name)
                    If ev IsNot Nothing Then
                        ev.AddEventHandler(element, [Delegate].CreateDelegate(ev.EventHandlerType, component, a.Value))
                    ElseIf p?.PropertyType.IsEnum Then
                        p.SetValue(element, [Enum].Parse(p.PropertyType, a.Value))
                    ElseIf p?.PropertyType.IsAssignableFrom(GetType(String)) Then
                        p.SetValue(element, a.Value)
                    End If
                End If
            Next
            For Each child In tag.Elements()
                Dim t = GetType(FrameworkElement).Assembly.GetTypes().FirstOrDefault(
                    Function(x) x.Name = child.Name.LocalName AndAlso x.IsSubclassOf(GetType(FrameworkElement)))
                ' A tag that names no FrameworkElement type in this assembly is skipped here,
                ' while the Windows XAML parser fails with a parse error on an unknown type.
                If t Is Nothing Then Continue For
                Dim e = CType(Activator.CreateInstance(t), FrameworkElement)
                Build(e, child, component)
                e.Parent = element
                If TypeOf element Is Panel Then element.Children.Add(e) Else element.Content = e
            Next
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As New List(Of FrameworkElement)
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
    End Class

    Public Class Canvas
        Inherits Panel
        Public Shared ReadOnly Property LeftProperty As New DependencyProperty()
        Public Shared ReadOnly Property TopProperty As New DependencyProperty()
    End Class

    Public Class ContentControl
        Inherits FrameworkElement
        Public Property Content As Object
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class Page
        Inherits UserControl
    End Class

    Public Class Frame
        Inherits ContentControl

        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            ' The parameter is ignored here, and no back stack or navigation events are kept,
            ' unlike the Windows Frame.
            Content = Activator.CreateInstance(sourcePageType)
            Return True
        End Function
    End Class

    Public Class Button
        Inherits ContentControl
        Public Event Click As RoutedEventHandler

        Friend Sub PerformClick()
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class HyperlinkButton
        Inherits Button
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives
    Public Class Popup
        Inherits FrameworkElement
        Private _child As FrameworkElement
        Public Property IsLightDismissEnabled As Boolean

        Public Property Child As FrameworkElement
            Get
                Return _child
            End Get
            Set(value As FrameworkElement)
                _child = value
                ' Setting Nothing throws here because Parent is set on the value, while Windows
                ' accepts a null Child.
                value.Parent = Me
            End Set
        End Property

        Public Property IsOpen As Boolean
            Get
                Return Window.Current.Popups.Contains(Me)
            End Get
            Set(value As Boolean)
                Window.Current.Popups.Remove(Me)
                If value Then Window.Current.Popups.Add(Me)
            End Set
        End Property
    End Class
End Namespace
