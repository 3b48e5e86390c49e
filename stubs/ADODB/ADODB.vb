' Stand-in for Microsoft ADO (ActiveX Data Objects) with the Jet OLE DB provider, written for this
' project: there is no COM and no Jet here. It holds only the members that the program calls and
' hands the SQL to SQLite through Microsoft.Data.Sqlite. The database file is an SQLite file; the
' "Jet OLEDB:Database Password" part of the connection string is not checked.
Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenDynamic = 2
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
    End Enum

    Public Enum SchemaEnum
        adSchemaTables = 20
    End Enum

    Public Class Connection
        Friend Bag As SqliteConnection
        Public Property CursorLocation As CursorLocationEnum

        ' Takes the file from "Data Source=" and opens it read-write; a missing file is an error, as with Jet.
        Public Sub Open(ConnectionString As String)
            Dim Yol As String = Regex.Match(ConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            Dim Ayar As New SqliteConnectionStringBuilder With {.DataSource = Yol.Replace("\"c, IO.Path.DirectorySeparatorChar),
                .Mode = SqliteOpenMode.ReadWrite, .Pooling = False}
            Bag = New SqliteConnection(Ayar.ToString())
            Bag.Open()
        End Sub

        Public Sub Execute(CommandText As String)
            ' SQLite has no ALTER COLUMN, and its columns already take Text and NULL: only check that
            ' the table and the column exist, as Jet fails otherwise.
            Dim Kolon As Match = Regex.Match(CommandText, "^\s*ALTER\s+TABLE\s+(\S+)\s+ALTER\s+COLUMN\s+(\S+)", RegexOptions.IgnoreCase)
            If Kolon.Success Then CommandText = "SELECT " & Kolon.Groups(2).Value & " FROM " & Kolon.Groups(1).Value & " LIMIT 0"
            Using Komut As New SqliteCommand(CommandText, Bag)
                Komut.ExecuteNonQuery()
            End Using
        End Sub

        Public Function OpenSchema(Schema As SchemaEnum) As Recordset
            Dim Komut As New SqliteCommand("SELECT name AS TABLE_NAME FROM sqlite_master WHERE type = $tur", Bag)
            Komut.Parameters.AddWithValue("$tur", "table")
            OpenSchema = New Recordset
            OpenSchema.Oku(Komut)
        End Function

        Public Sub Close()
            Bag.Close()
        End Sub
    End Class

    ' Reads the whole result at Open; the current row is Satırlar(Konum).
    Public Class Recordset
        Friend Adlar As New List(Of String)
        Friend Satırlar As New List(Of Object())
        Friend Konum As Integer

        Public Sub Open(Source As String, ActiveConnection As Connection, CursorType As CursorTypeEnum, LockType As LockTypeEnum)
            Oku(New SqliteCommand(Source, ActiveConnection.Bag))
        End Sub

        Friend Sub Oku(Komut As SqliteCommand)
            Using Komut
                Dim Okuyucu As SqliteDataReader = Komut.ExecuteReader()
                For i As Integer = 0 To Okuyucu.FieldCount - 1
                    Adlar.Add(Okuyucu.GetName(i))
                Next
                While Okuyucu.Read()
                    Dim Satır(Okuyucu.FieldCount - 1) As Object
                    Okuyucu.GetValues(Satır)
                    Satırlar.Add(Satır)
                End While
            End Using
            Konum = 0
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Konum >= Satırlar.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return Satırlar.Count = 0
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Public Sub MoveFirst()
            Konum = 0
        End Sub

        Public Sub MoveNext()
            Konum += 1
        End Sub

        Public Sub Close()
            Adlar.Clear()
            Satırlar.Clear()
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly Kayıt As Recordset

        Friend Sub New(Kayıt As Recordset)
            Me.Kayıt = Kayıt
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Kayıt.Adlar.Count
            End Get
        End Property

        ' By 0-based index, or by name without regard to case, as with Jet.
        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Dim Ad As String = Index
                    Index = Kayıt.Adlar.FindIndex(Function(x) String.Equals(x, Ad, StringComparison.OrdinalIgnoreCase))
                    If Index < 0 Then Throw New ArgumentException("Item cannot be found in the collection: " & Ad)
                End If
                Return New Field(Kayıt, Index)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly Kayıt As Recordset
        Private ReadOnly Sıra As Integer

        Friend Sub New(Kayıt As Recordset, Sıra As Integer)
            Me.Kayıt = Kayıt
            Me.Sıra = Sıra
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Kayıt.Adlar(Sıra)
            End Get
        End Property

        ' NULL comes back as DBNull.
        Public ReadOnly Property Value As Object
            Get
                Return Kayıt.Satırlar(Kayıt.Konum)(Sıra)
            End Get
        End Property
    End Class

End Namespace
