' Stand-in for the vendor API's database: what clients write is kept as one JSON file per
' document in a data folder, as <data>/<client>/<collection>/<key>.json. Record collections use
' numeric keys (the record's id); other documents are keyed by their selector (e.g. StartDate=...).
Imports Newtonsoft.Json.Linq

Public Class Store

    Private ReadOnly mRoot As String
    Private ReadOnly mLock As New Object

    Public Sub New(Root As String)
        mRoot = Root
        Directory.CreateDirectory(mRoot)
    End Sub

    Private Shared Function SafeName(Name As String) As String
        Return If(Name = "", "_", Uri.EscapeDataString(Name).Replace("%", "~"))
    End Function

    Public Function Folder(Client As String, Collection As String) As String
        Return Path.Combine(mRoot, SafeName(Client), SafeName(Collection))
    End Function

    Private Function FileOf(Client As String, Collection As String, Key As String) As String
        Return Path.Combine(Folder(Client, Collection), SafeName(Key) & ".json")
    End Function

    Public Function Read(Client As String, Collection As String, Key As String) As JObject
        SyncLock mLock
            Dim f As String = FileOf(Client, Collection, Key)
            If Not File.Exists(f) Then Return Nothing
            Return CType(MongoJson.Parse(File.ReadAllText(f)), JObject)
        End SyncLock
    End Function

    Public Sub Write(Client As String, Collection As String, Key As String, Doc As JObject)
        SyncLock mLock
            Directory.CreateDirectory(Folder(Client, Collection))
            File.WriteAllText(FileOf(Client, Collection, Key), MongoJson.Write(Doc))
        End SyncLock
    End Sub

    Public Function Delete(Client As String, Collection As String, Key As String) As Boolean
        SyncLock mLock
            Dim f As String = FileOf(Client, Collection, Key)
            If Not File.Exists(f) Then Return False
            File.Delete(f)
            Return True
        End SyncLock
    End Function

    ''' <summary>The keys held in a collection; numeric ones (records) sorted by id first.</summary>
    Public Function Keys(Client As String, Collection As String) As List(Of String)
        SyncLock mLock
            Dim d As String = Folder(Client, Collection)
            If Not Directory.Exists(d) Then Return New List(Of String)
            Dim l As List(Of String) = Directory.GetFiles(d, "*.json").Select(Function(f) Uri.UnescapeDataString(Path.GetFileNameWithoutExtension(f).Replace("~", "%"))).ToList
            Return l.OrderBy(Function(k) If(IsNumeric(k), CLng(k), Long.MaxValue)).ThenBy(Function(k) k).ToList
        End SyncLock
    End Function

    ''' <summary>Issues the next record id of a collection (ids are never reused).</summary>
    Public Function NextId(Client As String, Collection As String) As Long
        SyncLock mLock
            Dim d As String = Folder(Client, Collection)
            Directory.CreateDirectory(d)
            Dim counter As String = Path.Combine(d, "nextid.txt")
            Dim n As Long = If(File.Exists(counter), CLng(File.ReadAllText(counter)), 1)
            For Each k As String In Keys(Client, Collection)
                If IsNumeric(k) Then n = Math.Max(n, CLng(k) + 1)
            Next
            File.WriteAllText(counter, CStr(n + 1))
            Return n
        End SyncLock
    End Function

    Public Function BinaryFile(Client As String, Collection As String, Key As String) As String
        Return Path.Combine(Folder(Client, Collection), SafeName(Key) & ".bin")
    End Function

End Class
