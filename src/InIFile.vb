Imports System.IO

''' <summary>
''' The settings in config.ini in the program's folder. Each setter writes the file at once.
''' </summary>
Public Class InIFile
    ''' <summary>
    ''' Every instance works on this one file and nothing is cached, so each getter re-reads it and
    ''' sees what another instance has just written.
    ''' </summary>
    Private FileName As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini")

    ''' <summary>
    ''' Returns the trimmed text after the first line starting with key= in any letter case, so
    ''' "hotkey= Q " gives "Q". A missing key, a missing file or a read error all give an empty
    ''' string.
    ''' </summary>
    Private Function ReadKey(ByVal key As String) As String
        Try
            For Each line As String In File.ReadAllLines(FileName)
                If line.StartsWith(key & "=", StringComparison.OrdinalIgnoreCase) Then Return line.Substring(key.Length + 1).Trim
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Replaces the first key= line in place, or else appends the pair, and keeps all other lines
    ''' in order. A missing file is created. The "=" in the match keeps a key from matching a longer
    ''' key that shares its start.
    ''' </summary>
    Private Sub WriteKey(ByVal key As String, ByVal value As String)
        Dim lines As New List(Of String)
        If File.Exists(FileName) Then lines.AddRange(File.ReadAllLines(FileName))
        Dim i As Integer = lines.FindIndex(Function(l) l.StartsWith(key & "=", StringComparison.OrdinalIgnoreCase))
        If i < 0 Then lines.Add(key & "=" & value) Else lines(i) = key & "=" & value
        File.WriteAllLines(FileName, lines.ToArray)
    End Sub

    Public Property QQuser() As String
        Get
            Return ReadKey("QQuser")
        End Get
        Set(ByVal value As String)
            WriteKey("QQuser", value)
        End Set
    End Property

    Public Property QQpwd() As String
        Get
            Return ReadKey("QQpwd")
        End Get
        Set(ByVal value As String)
            WriteKey("QQpwd", value)
        End Set
    End Property

    Public Property SINAuser() As String
        Get
            Return ReadKey("SINAuser")
        End Get
        Set(ByVal value As String)
            WriteKey("SINAuser", value)
        End Set
    End Property

    Public Property SINApwd() As String
        Get
            Return ReadKey("SINApwd")
        End Get
        Set(ByVal value As String)
            WriteKey("SINApwd", value)
        End Set
    End Property

    Public Property BlnAutoUpdate() As Boolean
        Get
            ' Only a stored true, in any letter case, reads as True. The setter stores True or
            ' False.
            Return ReadKey("BlnAutoUpdate").ToUpper = "TRUE"
        End Get
        Set(ByVal value As Boolean)
            WriteKey("BlnAutoUpdate", value.ToString)
        End Set
    End Property

    Public Property IntRefresh() As Integer
        Get
            ' Val takes the leading number, so a missing key gives 0 and "120abc" gives 120. A
            ' number beyond Integer range makes the conversion throw.
            Return Val(ReadKey("IntRefresh"))
        End Get
        Set(ByVal value As Integer)
            WriteKey("IntRefresh", value.ToString)
        End Set
    End Property

    Public Property HotKey() As String
        Get
            Return ReadKey("HotKey")
        End Get
        Set(ByVal value As String)
            WriteKey("HotKey", value)
        End Set
    End Property
End Class
