''' <summary>
''' Tests the database routines against an SQLite file that VT writes beside the program. Each test
''' opens the connection itself with BaglantıAc and closes it before making its checks through
''' VT.Sorgu.
''' </summary>
Public Class VeritabaniTestleri

    ''' <summary>
    ''' Gives "table:column count" pairs, separated by spaces and in sqlite_master order.
    ''' </summary>
    Private Const KolonSayıları As String = "SELECT group_concat(t.name || ':' || (SELECT count(*) FROM pragma_table_info(t.name)), ' ') FROM sqlite_master t"

    <Fact>
    Sub BaglantiAc_YanindakiDosyayiAcar_BaglantiKapat_Kapatir()
        VT.Yeni()
        VT.Sorgu("CREATE TABLE tatiller (sıra Text)")
        BaglantıAc()
        Assert.False(BaglantıHatası)
        Assert.True(TabloKontrol(conn, "tatiller"))
        BaglantıKapat()
        Assert.Null(conn)
    End Sub

    <Fact>
    Sub TablolarinKontrolu_TablolariVeKolonlariKurar_IkinciKezDegistirmez()
        VT.Yeni()
        BaglantıAc()
        TablolarınKontrolü()
        ' The schema text is saved here so that the second run can be shown to leave it unchanged.
        Dim Şema As Object = VT.Sorgu("SELECT group_concat(sql) FROM sqlite_master")
        TablolarınKontrolü()
        BaglantıKapat()
        Assert.Equal("Kurum:12 NöbetYerleri:4 Ögrenciler:7 ögrencinöbetleri:10 nöbetaçıklama:2 tatiller:2 muafgünler:7", VT.Sorgu(KolonSayıları))
        Assert.Equal(Şema, VT.Sorgu("SELECT group_concat(sql) FROM sqlite_master"))
    End Sub

    <Fact>
    Sub TablolarinKontrolu_EksikKolonuEkler_SatiriKorur()
        VT.Yeni()
        ' The table starts with two columns and one row; the five missing columns are added later
        ' without recreating the table.
        VT.Sorgu("CREATE TABLE Ögrenciler (sıra Text, ögrad Text)")
        VT.Sorgu("INSERT INTO Ögrenciler (ögrad) VALUES (@p0)", "Ali")
        BaglantıAc()
        TablolarınKontrolü()
        BaglantıKapat()
        Assert.Equal("Ali", VT.Sorgu("SELECT ögrad FROM Ögrenciler"))
        Assert.Equal(7L, VT.Sorgu("SELECT count(*) FROM pragma_table_info(@p0)", "Ögrenciler"))
    End Sub

    <Fact>
    Sub KurumBilgileriYukleme_SonSatiriOkur_BosTablodaEskiDegerlerKalir()
        VT.Yeni()
        BaglantıAc()
        TablolarınKontrolü()
        ' With an empty Kurum table, the globals keep their earlier values.
        Kurumili = "önceki"
        KurumBilgileriYükleme()
        Assert.Equal("önceki", Kurumili)

        Dim Kolonlar() As String = Split("ili okuladı müdür ögretimyılı resmibaslık meblogoonay meblogoyolu kurumlogoonay kurumlogoyolu düzenadsoyad")
        ' The first row fills ili and düzenünvan; the second row fills ten columns, each with its
        ' own column name as the value.
        VT.Sorgu("INSERT INTO Kurum (ili, düzenünvan) VALUES (@p0, @p0)", "ilk satır")
        VT.Sorgu("INSERT INTO Kurum (" & Join(Kolonlar, ",") & ") VALUES (" & Join(Kolonlar.Select(Function(k, i) "@p" & i).ToArray(), ",") & ")", Kolonlar)
        KurumBilgileriYükleme()
        BaglantıKapat()
        Assert.Equal(Kolonlar, {Kurumili, KurumOkulAdı, KurumMüdür, KurumÖgretimYılı, KurumBaşlık, KurumMEBLogoOnay, KurumMEBLogoYolu,
                                KurumKurumLogoOnay, KurumKurumLogoYolu, KurumDüzenAdSoyad})
        ' Only the last row is read, so the NULL düzenünvan comes back as an empty string rather
        ' than "ilk satır".
        Assert.Equal("", KurumDüzenÜnvan)
    End Sub

    <Fact>
    Sub TabloSil_TabloyuSiler()
        VT.Yeni()
        VT.Sorgu("CREATE TABLE tatiller (sıra Text)")
        BaglantıAc()
        TabloSil(conn, "tatiller")
        Assert.False(TabloKontrol(conn, "tatiller"))
        BaglantıKapat()
    End Sub

End Class
