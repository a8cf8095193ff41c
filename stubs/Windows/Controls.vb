' Stand-in for the Windows Runtime (Windows.UI.Xaml.Controls, .Controls.Primitives, .Navigation and
' Windows.ApplicationModel.Activation): only the members this app and the host call.
Imports System.Collections.ObjectModel
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Navigation

Namespace Windows.UI.Xaml.Controls

    Public NotInheritable Class UIElementCollection
        Inherits Collection(Of UIElement)
        Private ReadOnly owner As Panel

        Friend Sub New(owner As Panel)
            Me.owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As UIElement)
            MyBase.InsertItem(index, item)
            owner.Adopt(item)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each element In Me.OfType(Of FrameworkElement)()
                element.Parent = Nothing
            Next
            MyBase.ClearItems()
        End Sub
    End Class

    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As New UIElementCollection(Me)

        Friend Overrides Function Kids() As IEnumerable(Of FrameworkElement)
            Return MyBase.Kids().Concat(Children.OfType(Of FrameworkElement)())
        End Function
    End Class

    Public Class Canvas
        Inherits Panel

        Public Shared Function GetLeft(element As UIElement) As Double
            Return CDbl(element.GetValue("Canvas.Left"))
        End Function

        Public Shared Sub SetLeft(element As UIElement, length As Double)
            element.Values("Canvas.Left") = length
        End Sub

        Public Shared Function GetTop(element As UIElement) As Double
            Return CDbl(element.GetValue("Canvas.Top"))
        End Function

        Public Shared Sub SetTop(element As UIElement, length As Double)
            element.Values("Canvas.Top") = length
        End Sub
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
    End Class

    Public Class ContentControl
        Inherits FrameworkElement

        Public Property Content As Object
            Get
                Return GetValue("Content")
            End Get
            Set(value As Object)
                SetChild("Content", value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Trimmed: a content control here.
    ''' </summary>
    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class Page
        Inherits UserControl

        Public Property TopAppBar As AppBar
            Get
                Return GetValue("TopAppBar")
            End Get
            Set(value As AppBar)
                SetChild("TopAppBar", value)
            End Set
        End Property

        Public Property BottomAppBar As AppBar
            Get
                Return GetValue("BottomAppBar")
            End Get
            Set(value As AppBar)
                SetChild("BottomAppBar", value)
            End Set
        End Property

        Protected Overridable Sub OnNavigatedTo(e As NavigationEventArgs)
        End Sub

        Friend Sub NavigatedTo(e As NavigationEventArgs)
            OnNavigatedTo(e)
        End Sub
    End Class

    Public Class Frame
        Inherits ContentControl

        Public Function Navigate(sourcePageType As Type) As Boolean
            Dim page As Page = Activator.CreateInstance(sourcePageType)
            Content = page
            ' The page gets an empty NavigationEventArgs, unlike the Windows Runtime's, which
            ' carries the navigation parameter, page type and mode; there is no back stack or
            ' Navigating event here, and the result is always True.
            page.NavigatedTo(New NavigationEventArgs)
            Return True
        End Function
    End Class

    Public Class AppBar
        Inherits ContentControl
    End Class

    Public Class Button
        Inherits ContentControl
        Public Event Click As RoutedEventHandler

        Friend Sub OnClick()
            ' Click fires only when the host calls this, with no pointer, keyboard or Command
            ' handling as in the Windows Runtime.
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class Image
        Inherits FrameworkElement
        Public Property Source As ImageSource
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String
    End Class

    Public Class Viewbox
        Inherits FrameworkElement

        Public Property Child As UIElement
            Get
                Return GetValue("Child")
            End Get
            Set(value As UIElement)
                SetChild("Child", value)
            End Set
        End Property
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives

    Public NotInheritable Class DragDeltaEventArgs
        Inherits RoutedEventArgs

        Friend Sub New(horizontalChange As Double, verticalChange As Double)
            Me.HorizontalChange = horizontalChange
            Me.VerticalChange = verticalChange
        End Sub

        Public ReadOnly Property HorizontalChange As Double
        Public ReadOnly Property VerticalChange As Double
    End Class

    Public Delegate Sub DragDeltaEventHandler(sender As Object, e As DragDeltaEventArgs)

    Public Class Thumb
        Inherits FrameworkElement
        Public Event DragDelta As DragDeltaEventHandler

        Friend Sub OnDragDelta(e As DragDeltaEventArgs)
            RaiseEvent DragDelta(Me, e)
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation

    Public NotInheritable Class NavigationEventArgs
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation

    ''' <summary>
    ''' Empty here, unlike the Windows Runtime's, which carries the launch arguments, tile id and
    ''' previous execution state.
    ''' </summary>
    Public NotInheritable Class LaunchActivatedEventArgs
    End Class
End Namespace
