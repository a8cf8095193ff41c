' Stand-in for the Windows Runtime (Windows.Storage, .Pickers, .AccessCache and .Streams): local settings and
' the future-access list kept as text files in the app's local folder, files opened from disk, and a file
' picker that reads the picked path from standard input.
Imports System.IO
Imports Windows.UI.Xaml

Namespace Windows.Storage

    ''' <summary>
    ''' A text file of key, tab, value lines, read at each use and written at each change.
    ''' </summary>
    Friend Module KeyValueFile
        Function Read(fileName As String) As Dictionary(Of String, String)
            If Not File.Exists(fileName) Then Return New Dictionary(Of String, String)
            Return File.ReadAllLines(fileName).Select(Function(line) line.Split(vbTab, 2)).ToDictionary(Function(pair) pair(0), Function(pair) pair(1))
        End Function

        Sub Write(fileName As String, values As Dictionary(Of String, String))
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            File.WriteAllLines(fileName, values.Select(Function(pair) pair.Key & vbTab & pair.Value))
        End Sub
    End Module

    Public Enum ApplicationDataCreateDisposition
        Always
    End Enum

    Public Enum FileAccessMode
        Read
    End Enum

    Public NotInheritable Class ApplicationData
        Public Shared ReadOnly Property Current As New ApplicationData

        ''' <summary>
        ''' The app's local folder, under LocalApplicationData; found anew at each use, so tests can move it.
        ''' </summary>
        Friend Shared ReadOnly Property LocalPath As String
            Get
                Dim data = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.DoNotVerify)
                Return Path.Combine(data, Application.Current.GetType().Assembly.GetName().Name)
            End Get
        End Property

        Public ReadOnly Property LocalSettings As ApplicationDataContainer
            Get
                Return New ApplicationDataContainer(Path.Combine(LocalPath, "Settings"))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A folder: its containers are its subfolders, its values a file in it.
    ''' </summary>
    Public NotInheritable Class ApplicationDataContainer
        Private ReadOnly folder As String

        Friend Sub New(folder As String)
            Me.folder = folder
            Values = New ApplicationDataContainerSettings(Path.Combine(folder, "Values.txt"))
        End Sub

        Public ReadOnly Property Values As ApplicationDataContainerSettings

        Public ReadOnly Property Containers As IReadOnlyDictionary(Of String, ApplicationDataContainer)
            Get
                Return Directory.CreateDirectory(folder).GetDirectories().ToDictionary(Function(d) d.Name, Function(d) New ApplicationDataContainer(d.FullName))
            End Get
        End Property

        Public Function CreateContainer(name As String, disposition As ApplicationDataCreateDisposition) As ApplicationDataContainer
            Return New ApplicationDataContainer(Directory.CreateDirectory(Path.Combine(folder, name)).FullName)
        End Function
    End Class

    Public NotInheritable Class ApplicationDataContainerSettings
        Private ReadOnly valuesFile As String

        Friend Sub New(valuesFile As String)
            Me.valuesFile = valuesFile
        End Sub

        Default Public Property Item(key As String) As Object
            Get
                Dim value As String = Nothing
                KeyValueFile.Read(valuesFile).TryGetValue(key, value)
                Return value
            End Get
            Set(value As Object)
                Dim values = KeyValueFile.Read(valuesFile)
                values(key) = CStr(value)
                KeyValueFile.Write(valuesFile, values)
            End Set
        End Property
    End Class

    Public NotInheritable Class StorageFile

        Friend Sub New(path As String)
            Me.Path = path
        End Sub

        Public ReadOnly Property Path As String

        Public Function OpenAsync(accessMode As FileAccessMode) As Task(Of Streams.IRandomAccessStream)
            Return Task.FromResult(Of Streams.IRandomAccessStream)(New Streams.FileRandomAccessStream(Path))
        End Function
    End Class
End Namespace

Namespace Windows.Storage.Streams

    Public Interface IRandomAccessStream
        Inherits IDisposable
        Function AsStream() As Stream
    End Interface

    Friend NotInheritable Class FileRandomAccessStream
        Inherits FileStream
        Implements IRandomAccessStream

        Friend Sub New(path As String)
            MyBase.New(path, FileMode.Open, FileAccess.Read)
        End Sub

        Public Function AsStream() As Stream Implements IRandomAccessStream.AsStream
            Return Me
        End Function
    End Class
End Namespace

Namespace Windows.Storage.Pickers

    Public Enum PickerViewMode
        Thumbnail
    End Enum

    Public Enum PickerLocationId
        PicturesLibrary
    End Enum

    Public NotInheritable Class FileOpenPicker
        Public Property ViewMode As PickerViewMode
        Public Property SuggestedStartLocation As PickerLocationId
        Public ReadOnly Property FileTypeFilter As New List(Of String)

        ''' <summary>
        ''' The host's picker: the next line of standard input is the picked path. An empty line, the end of
        ''' input, a missing file or a type outside FileTypeFilter is a cancelled pick (Nothing).
        ''' </summary>
        Public Function PickSingleFileAsync() As Task(Of StorageFile)
            Dim picked = Console.ReadLine()
            If String.IsNullOrEmpty(picked) OrElse Not File.Exists(picked) OrElse
                Not FileTypeFilter.Contains(Path.GetExtension(picked), StringComparer.OrdinalIgnoreCase) Then
                Return Task.FromResult(Of StorageFile)(Nothing)
            End If
            Return Task.FromResult(New StorageFile(Path.GetFullPath(picked)))
        End Function
    End Class
End Namespace

Namespace Windows.Storage.AccessCache

    Public Structure AccessListEntry
        Public Token As String
    End Structure

    Public NotInheritable Class StorageApplicationPermissions
        Public Shared ReadOnly Property FutureAccessList As New StorageItemAccessList
    End Class

    ''' <summary>
    ''' Tokens and the paths of their files, kept in a file in the app's local folder.
    ''' </summary>
    Public NotInheritable Class StorageItemAccessList

        Private Shared ReadOnly Property ListFile As String
            Get
                Return Path.Combine(ApplicationData.LocalPath, "FutureAccessList.txt")
            End Get
        End Property

        Private Shared Sub Change(edit As Action(Of Dictionary(Of String, String)))
            Dim list = KeyValueFile.Read(ListFile)
            edit(list)
            KeyValueFile.Write(ListFile, list)
        End Sub

        Public ReadOnly Property Entries As IReadOnlyList(Of AccessListEntry)
            Get
                Return KeyValueFile.Read(ListFile).Keys.Select(Function(token) New AccessListEntry With {.Token = token}).ToList()
            End Get
        End Property

        Public Function Add(file As StorageFile) As String
            Dim token = Guid.NewGuid().ToString("N")
            Change(Sub(list) list(token) = file.Path)
            Return token
        End Function

        Public Sub Remove(token As String)
            Change(Sub(list) list.Remove(token))
        End Sub

        Public Sub Clear()
            Change(Sub(list) list.Clear())
        End Sub

        Public Function GetFileAsync(token As String) As Task(Of StorageFile)
            Return Task.FromResult(New StorageFile(KeyValueFile.Read(ListFile)(token)))
        End Function
    End Class
End Namespace
