' The module and its forms are shared state: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' A database file beside Application.StartupPath, where BaglantıAc looks for it, and SQL on it.
Module VT
    Public ReadOnly Yol As String = IO.Path.Combine(Application.StartupPath, "nbtögr.mdb")

    ' An empty file is an empty database.
    Public Sub Yeni()
        IO.File.WriteAllBytes(Yol, New Byte() {})
    End Sub

    Public Function Sorgu(Sql As String, ParamArray Değerler() As Object) As Object
        Using Bag As New SqliteConnection("Data Source=" & Yol & ";Pooling=False"), Komut As SqliteCommand = Bag.CreateCommand()
            Bag.Open()
            Komut.CommandText = Sql
            For i As Integer = 0 To Değerler.Length - 1
                Komut.Parameters.AddWithValue("@p" & i, Değerler(i))
            Next
            Return Komut.ExecuteScalar()
        End Using
    End Function
End Module
