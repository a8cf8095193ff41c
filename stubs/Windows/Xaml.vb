' Stand-in for the Windows Runtime (Windows.UI.Xaml): elements, the window and the application, only as far
' as this app and the host call them. No layout, rendering or animation timing.
Imports System.Reflection
Imports System.Xml.Linq
Imports Windows.ApplicationModel.Activation
Imports Windows.UI
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Media.Animation

Namespace Windows.UI.Xaml

    Public Class RoutedEventArgs
    End Class

    Public Delegate Sub RoutedEventHandler(sender As Object, e As RoutedEventArgs)

    Public Class DependencyObject
        ''' <summary>
        ''' Property values by name; attached ones as Owner.Property, such as Canvas.Left.
        ''' </summary>
        Friend ReadOnly Values As New Dictionary(Of String, Object)

        Friend Function GetValue(name As String) As Object
            Dim value As Object = Nothing
            Values.TryGetValue(name, value)
            Return value
        End Function
    End Class

    Public Class UIElement
        Inherits DependencyObject
    End Class

    Public Class FrameworkElement
        Inherits UIElement

        Public Event Loaded As RoutedEventHandler
        Public Property Name As String
        Public Property Parent As DependencyObject
        Public Property BaseUri As Uri
        Private isLoaded As Boolean

        ''' <summary>
        ''' Holds a single child (Content, Child, an app bar) and adopts it.
        ''' </summary>
        Friend Sub SetChild(name As String, value As Object)
            Values(name) = value
            Adopt(value)
        End Sub

        ''' <summary>
        ''' A child that joins gets this element as its parent, and loads at once when this one is loaded.
        ''' </summary>
        Friend Sub Adopt(child As Object)
            Dim element = TryCast(child, FrameworkElement)
            If element Is Nothing Then Return
            element.Parent = Me
            If isLoaded Then element.Load()
        End Sub

        Friend Sub Load()
            If isLoaded Then Return
            isLoaded = True
            RaiseEvent Loaded(Me, New RoutedEventArgs)
            For Each child In Kids().ToList()
                child.Load()
            Next
        End Sub

        Friend Overridable Function Kids() As IEnumerable(Of FrameworkElement)
            Return Values.Values.OfType(Of FrameworkElement)()
        End Function

        Friend Function Descendants() As IEnumerable(Of FrameworkElement)
            Return Kids().SelectMany(Function(kid) kid.Descendants().Prepend(kid))
        End Function

        Public Function FindName(name As String) As Object
            Return Descendants().FirstOrDefault(Function(element) element.Name = name)
        End Function
    End Class

    Public NotInheritable Class Window
        Public Shared Property Current As Window
        Public Property Content As UIElement

        Public Sub Activate()
            DirectCast(Content, FrameworkElement).Load()
        End Sub
    End Class

    Public NotInheritable Class ApplicationInitializationCallbackParams
    End Class

    Public Delegate Sub ApplicationInitializationCallback(p As ApplicationInitializationCallbackParams)

    Public Class Application
        Public Shared Property Current As Application

        Public Sub New()
            Current = Me
        End Sub

        Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ''' <summary>
        ''' The host: launches the app in a new window and shows it, then runs each line of standard input
        ''' as a command and shows the window again.
        ''' </summary>
        Public Shared Sub Start(callback As ApplicationInitializationCallback)
            Window.Current = New Window
            callback(New ApplicationInitializationCallbackParams)
            Current.OnLaunched(New LaunchActivatedEventArgs)
            Console.Write(Host.Screen())
            Dim line = Console.ReadLine()
            Do Until line Is Nothing
                Host.Execute(line)
                Console.Write(Host.Screen())
                line = Console.ReadLine()
            Loop
        End Sub

        ''' <summary>
        ''' The file behind an ms-appx:/// uri: the app's own folder.
        ''' </summary>
        Friend Shared Function AppFile(uri As Uri) As String
            Return IO.Path.Combine(AppContext.BaseDirectory, uri.AbsolutePath.TrimStart("/"c))
        End Function

        ''' <summary>
        ''' Reads the .xaml file, builds the elements it names, sets their matching properties and puts
        ''' each x:Name into the component's field of that name.
        ''' </summary>
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            If TypeOf component Is FrameworkElement Then component.BaseUri = resourceLocator
            Build(component, XElement.Load(AppFile(resourceLocator)), component)
        End Sub

        Private Shared Function Build(target As Object, node As XElement, component As Object) As Object
            For Each attribute In node.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration)
                Dim name = attribute.Name.LocalName
                If name.Contains("."c) Then
                    DirectCast(target, DependencyObject).Values(name) = attribute.Value
                Else
                    SetMember(target, name, attribute.Value)
                End If
                If name = "Name" Then
                    component.GetType().GetProperty(attribute.Value, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)?.SetValue(component, target)
                End If
            Next
            If TypeOf target Is Storyboard Then DirectCast(target, Storyboard).Scope = component
            For Each child In node.Elements()
                Dim parts = child.Name.LocalName.Split("."c)
                If parts.Length = 2 Then
                    For Each value In child.Elements()
                        SetMember(target, parts(1), Create(value, component))
                    Next
                ElseIf target.GetType().GetProperty("Children") IsNot Nothing Then
                    target.Children.Add(Create(child, component))
                Else
                    SetMember(target, If(target.GetType().GetProperty("Child") Is Nothing, "Content", "Child"), Create(child, component))
                End If
            Next
            Return target
        End Function

        Private Shared Function Create(node As XElement, component As Object) As Object
            Dim type = GetType(Application).Assembly.GetTypes().First(Function(t) t.Name = node.Name.LocalName)
            Return Build(Activator.CreateInstance(type), node, component)
        End Function

        Private Shared Sub SetMember(target As Object, name As String, value As Object)
            Dim member = target.GetType().GetProperty(name)
            If member Is Nothing OrElse Not member.CanWrite Then Return
            If TypeOf value Is String AndAlso member.PropertyType Is GetType(Color) Then value = Color.Parse(value)
            If TypeOf value Is String AndAlso member.PropertyType Is GetType(Brush) Then value = New SolidColorBrush With {.Color = Color.Parse(value)}
            member.SetValue(target, value)
        End Sub
    End Class
End Namespace
