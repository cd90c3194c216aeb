' Stand-in for the Microsoft Scripting Runtime (scrrun.dll): FileSystemObject, TextStream, Dictionary, Tristate.
Namespace Scripting
    Public Enum Tristate
        TristateTrue = -1
        TristateFalse = 0
        TristateUseDefault = -2
    End Enum

    Friend Module FsPath
        '"\"区切りのパスをこの環境のパスにする
        Friend Function P(ByVal path As String) As String
            Return path.Replace("\", "/")
        End Function
    End Module

    Public Class FileSystemObject
        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return IO.File.Exists(P(FileSpec))
        End Function

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return IO.Directory.Exists(P(FolderSpec))
        End Function

        Public Sub CreateFolder(ByVal Path As String)
            IO.Directory.CreateDirectory(P(Path))
        End Sub

        'コピー先が既存フォルダならその中へ同名でコピー
        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            Dim s As String = P(Source), d As String = P(Destination)
            ' Here an existing folder always receives the file. The Scripting Runtime treats the
            ' destination as a folder only when it ends with a path separator.
            If IO.Directory.Exists(d) Then d = IO.Path.Combine(d, IO.Path.GetFileName(s))
            IO.File.Copy(s, d, OverWriteFiles)
        End Sub

        'IOMode 1:読込 2:書込 8:追記
        Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As Integer = 1, Optional ByVal Create As Boolean = False, Optional ByVal Format As Tristate = Tristate.TristateFalse) As TextStream
            ' TristateFalse and TristateUseDefault both mean UTF-8 without a byte-order mark here,
            ' while the Scripting Runtime uses the system ANSI code page.
            Return New TextStream(P(FileName), IOMode, Create, If(Format = Tristate.TristateTrue, Text.Encoding.Unicode, New Text.UTF8Encoding(False)))
        End Function

        Public Function GetFileVersion(ByVal FileName As String) As String
            Return If(FileVersionInfo.GetVersionInfo(P(FileName)).FileVersion, "")
        End Function
    End Class

    Public Class TextStream
        Private r As IO.StreamReader, w As IO.StreamWriter

        Friend Sub New(ByVal path As String, ByVal iomode As Integer, ByVal create As Boolean, ByVal enc As Text.Encoding)
            If iomode = 1 Then
                r = New IO.StreamReader(path, enc)
            Else
                w = New IO.StreamWriter(New IO.FileStream(path, If(iomode = 8, IO.FileMode.Append, If(create, IO.FileMode.Create, IO.FileMode.Truncate)), IO.FileAccess.Write), enc)
            End If
        End Sub

        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                Return r.Peek() < 0
            End Get
        End Property

        Public Function ReadLine() As String
            Return r.ReadLine()
        End Function

        Public Function ReadAll() As String
            Return r.ReadToEnd()
        End Function

        Public Sub WriteLine(Optional ByVal Text As String = "")
            w.Write(Text & vbCrLf)
        End Sub

        Public Sub Close()
            r?.Close()
            w?.Close()
        End Sub
    End Class

    '挿入順を保つ。For Each はキーを返す
    Public Class Dictionary
        Implements IEnumerable
        Private d As New Specialized.OrderedDictionary

        Public Sub Add(ByVal Key As Object, ByVal Item As Object)
            d.Add(Key, Item)
        End Sub

        Public Function Exists(ByVal Key As Object) As Boolean
            Return d.Contains(Key)
        End Function

        Default Public Property Item(ByVal Key As Object) As Object
            Get
                ' A missing key gives Nothing and adds nothing; Scripting.Dictionary adds the key
                ' with an empty value.
                Return d(Key)
            End Get
            Set(ByVal value As Object)
                d(Key) = value
            End Set
        End Property

        Public Sub Remove(ByVal Key As Object)
            d.Remove(Key)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return d.Count
            End Get
        End Property

        Public Function Keys() As Object()
            Return ToArray(d.Keys)
        End Function

        Public Function Items() As Object()
            Return ToArray(d.Values)
        End Function

        Private Function ToArray(ByVal c As ICollection) As Object()
            Dim a(c.Count - 1) As Object
            c.CopyTo(a, 0)
            Return a
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return d.Keys.GetEnumerator()
        End Function
    End Class
End Namespace
