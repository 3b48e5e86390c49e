''' <summary>
''' Tests the main form's startup and shutdown, the form-closing helpers, day names and Turkish
''' upper-casing. Each database test starts from an empty file made by VT.Yeni, so it does not
''' depend on tables that other tests leave behind.
''' </summary>
Public Class BaslangicTestleri

    Private Function Ana() As Form
        Return ÖGRENCİ_NÖBET_PRG.My.MyProject.Forms.AnaFrm
    End Function

    <Fact>
    Sub AnaFrm_AcilistaTablolariKurarVeBasligaOkulAdiniYazar()
        VT.Yeni()
        VT.Sorgu("CREATE TABLE Kurum (sıra Text, okuladı Text)")
        VT.Sorgu("INSERT INTO Kurum (okuladı) VALUES (@p0)", "Atatürk Lisesi")
        Ana.Show()
        Assert.True(Ana.IsMdiContainer)
        Assert.Contains("Atatürk Lisesi", Ana.Text)
        ' Kurum already exists and is kept, and the six other tables are added, giving seven
        ' entries.
        Assert.Equal(7L, VT.Sorgu("SELECT count(*) FROM sqlite_master"))
        Ana.Close()
        ' Closing the form runs BaglantıKapat, which leaves conn as Nothing.
        Assert.Null(conn)
    End Sub

    <Fact>
    Sub FormKapatHepsi_CocuklariKapatir_FormKapat_AdiVerileniBirakir()
        VT.Yeni()
        Ana.Show()
        Dim Çocuk1 As New Form With {.MdiParent = Ana}, Çocuk2 As New Form With {.MdiParent = Ana}
        Çocuk1.Show()
        Çocuk2.Show()
        FormKapatHepsi()
        Assert.Empty(Ana.MdiChildren)
        Assert.True(Çocuk1.IsDisposed And Çocuk2.IsDisposed)
        Assert.True(Ana.Visible)

        ' The main form is captured first, because FormKapat("Kalan") closes the other open forms
        ' and spares only the one with that name.
        Dim Açık As Form = Ana(), Kalan As New Form With {.Name = "Kalan"}
        Kalan.Show()
        FormKapat("Kalan")
        Assert.True(Açık.IsDisposed)
        Assert.False(Kalan.IsDisposed)
        Kalan.Close()
    End Sub

    <Fact>
    Sub GunAdiAl_BirdenYediyeGunAdlari_DigerleriBos()
        ' Numbers 1 to 7 run from Monday to Sunday, and 0 and 8 give an empty string; GünAdı keeps
        ' the last result.
        Dim Adlar() As String = {"", "PAZARTESİ", "SALI", "ÇARŞAMBA", "PERŞEMBE", "CUMA", "CUMARTESİ", "PAZAR", ""}
        For n As Integer = 0 To 8
            Assert.Equal(Adlar(n), GünAdıAl(n))
            Assert.Equal(Adlar(n), GünAdı)
        Next
    End Sub

    <Fact>
    Sub TurkceYap_Kod1254IleTurkceBuyukHarf()
        Dim Önceki As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The tr-TR culture is needed so that i becomes İ and ı becomes I; the previous culture is
        ' restored in Finally.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("tr-TR")
        Try
            Assert.Equal("ÇŞĞÜIİÖ ABZ", TurkceYap("çşğüıiö abz"))
            Assert.Equal("", TurkceYap(""))
        Finally
            Thread.CurrentThread.CurrentCulture = Önceki
        End Try
    End Sub

End Class
