''' <summary>
''' On load, opens the database, checks the tables and loads institution data to show the school
''' name; closing the form closes the connection.
''' </summary>
Public Class AnaFrm

    Private Sub AnaFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BaglantıAc()
        TablolarınKontrolü()
        KurumBilgileriYükleme()
        Me.Text = KurumOkulAdı
    End Sub

    Private Sub AnaFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        BaglantıKapat()
    End Sub

End Class
