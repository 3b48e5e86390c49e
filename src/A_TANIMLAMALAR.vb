' Shared module that holds global state and helpers for an Access database with tables such as
' Ögrenciler and ögrencinöbetleri. The global state covers the ADODB connection, recordsets reused
' across routines, and the institution details. The helpers close forms, uppercase text and name
' weekdays. BaglantıAc must open conn first; TablolarınKontrolü can then create missing tables and
' columns, and KurumBilgileriYükleme copies the Kurum rows into the Kurum* globals. TabloKontrol
' and KurumBilgileriYükleme both reuse rs, and KolonKontrolEt_Ekle reuses rs2, so these routines
' must run one after another, never nested.
Imports ADODB
Imports System.Data.OleDb
Module nöb_ögr_modül

    Public GünNo As Int32
    Public GünAdı As String

    ''' <summary>
    ''' Set by BaglantıAc; it becomes True only just before the process is ended.
    ''' </summary>
    Public BaglantıHatası As Boolean

    ''' <summary>
    ''' Main connection every routine here uses; BaglantıAc replaces it with a new object and
    ''' BaglantıKapat sets it to Nothing.
    ''' </summary>
    Public conn As New ADODB.Connection
    Public ConnA As New ADODB.Connection
    ''' <summary>
    ''' rs is overwritten by TabloKontrol and KurumBilgileriYükleme, and rs2 by KolonKontrolEt_Ekle;
    ''' each leaves its recordset closed and set to Nothing.
    ''' </summary>
    Public rs As New ADODB.Recordset
    Public rs0 As New ADODB.Recordset
    Public rs1 As New ADODB.Recordset
    Public rs2 As New ADODB.Recordset

    Public AccYolu As String
    Public AccYoluAnaliz As String
    Public YöneticiSifre As String
    Public KulAdı As String
    Public KulSifre As String
    Public VTsifre As String
    Public TblAd As String
    Public KlnAd As String
    Public bClose As Boolean
    Public TblKontrol As Boolean
    Public Sıralama As Boolean
    Public Gri As Color
    Public Sarı As Color
    Public Mavi As Color
    Public Kırmızı As Color
    Public Beyaz As Color
    Public Renk1 As Color
    Public Renk2 As Color

    Public AlanKontrol As Boolean

    ''' <summary>
    ''' Filled from the Kurum table by KurumBilgileriYükleme; they keep their prior values if the
    ''' table has no rows.
    ''' </summary>
    Public Kurumili As String
    Public KurumOkulAdı As String
    Public KurumMüdür As String
    Public KurumBaşlık As String

    Public KurumÖgretimYılı As String
    Public KurumDönem As String
    Public KurumMEBLogoYolu As String
    Public KurumKurumLogoYolu As String
    Public KurumMEBLogoOnay As String
    Public KurumKurumLogoOnay As String
    Public KurumDüzenAdSoyad As String
    Public KurumDüzenÜnvan As String

    Public Sub FormKapatHepsi() 'TÜM AÇIK FORMLARI KAPATIR
        Dim Child As Form
        ' Only the MDI children of AnaFrm are closed; AnaFrm itself and non-MDI forms stay open.
        For Each Child In AnaFrm.MdiChildren
            Child.Close()
        Next Child
    End Sub

    Public Sub FormKapat(HaricForm As String) ' verilen form adı hariç diğer formu kapatır

        Dim ofrm
        ' The open forms are copied into an ArrayList first because closing a form removes it from
        ' Application.OpenForms, which would break enumeration over the live collection. If
        ' HaricForm matches no open form's Name, every form is closed.
        For Each ofrm In New ArrayList(Application.OpenForms)
            If ofrm.Name <> HaricForm Then
                ofrm.Close()
            End If
        Next ofrm

    End Sub

    ''' <summary>
    ''' Maps one character code to its uppercase code and returns anything else unchanged. Codes 97
    ''' to 122 drop by 32, so 97 becomes 65, and the fixed pairs above cover the other lowercase
    ''' letters. 105 is tested before that range, so it gives 221 rather than 73. Codes that are
    ''' already uppercase fall through the last two empty branches unchanged.
    ''' </summary>
    Public Function trkBuyuk(key As Integer) As Integer

        'Büyük Harflere dönüşttürür
        If key = 231 Then
            key = 199
        ElseIf key = 254 Then
            key = 222
        ElseIf key = 240 Then
            key = 208
        ElseIf key = 252 Then
            key = 220
        ElseIf key = 253 Then
            key = 73
        ElseIf key = 105 Then '-->>>> i ->  İ
            key = 221
        ElseIf key = 246 Then
            key = 214
        ElseIf key > 96 And key < 123 Then
            key = key - 32
        ElseIf key > 64 And key < 91 Then
            'Siltme tuşuna basılmış demektir
        ElseIf (key = 199) Or (key = 222) Or (key = 208) Or (key = 220) Or (key = 73) Or (key = 221) Or (key = 214) Then
            'siltme tuşuna basılmıştır

        End If

        Return key

    End Function

    ''' <summary>
    ''' Uppercases a whole string by passing each character's Asc code through trkBuyuk and
    ''' rebuilding it with Chr, so the result depends on the current ANSI code page; an empty string
    ''' gives "".
    ''' </summary>
    Public Function TurkceYap(Mmetin As String)

        Dim Sonuc As String = ""
        Dim i, B As Integer
        Dim uz As Integer

        uz = Len(Mmetin)
        For i = 1 To uz
            B = trkBuyuk(Asc(Mid(Mmetin, i, 1)))
            Sonuc = Sonuc + Chr(B)
        Next

        Return Sonuc

    End Function

    ''' <summary>
    ''' Also stores the result in the shared GünAdı. 1 is Monday and 7 is Sunday, so 3 gives
    ''' ÇARŞAMBA; any value outside 1 to 7 gives "".
    ''' </summary>
    Public Function GünAdıAl(intGünno As Integer)
        GünAdı = ""

        Select Case intGünno
            Case 1
                GünAdı = "PAZARTESİ"
            Case 2
                GünAdı = "SALI"
            Case 3
                GünAdı = "ÇARŞAMBA"
            Case 4
                GünAdı = "PERŞEMBE"
            Case 5
                GünAdı = "CUMA"
            Case 6
                GünAdı = "CUMARTESİ"
            Case 7
                GünAdı = "PAZAR"
        End Select

        Return GünAdı

    End Function

    ''' <summary>
    ''' Error display used by the On Error handlers here; it only shows the code and description and
    ''' does not stop execution.
    ''' </summary>
    Public Sub Realhata(HataNo, HataAdı)

        MsgBox("HATA OLUŞTU: " + vbCrLf + "Hata kodu: " & HataNo & vbCrLf & "Hata Adı: " & HataAdı, vbCritical, "HATA UYARISI")

    End Sub

    ''' <summary>
    ''' Needs conn already opened by BaglantıAc; errors are reported through Realhata rather than
    ''' raised.
    ''' </summary>
    Public Sub KurumBilgileriYükleme()
        On Error GoTo hata
        rs = New ADODB.Recordset
        rs.Open("select * from kurum", conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        If rs.EOF And rs.BOF Then

        Else
            rs.MoveFirst()
            ' Every row overwrites the same globals, so with several rows the last one wins; & ""
            ' turns Null fields into empty strings.
            While Not rs.EOF
                Kurumili = rs.Fields("ili").Value & ""
                KurumOkulAdı = rs.Fields("okuladı").Value & ""
                KurumMüdür = rs.Fields("müdür").Value & ""
                KurumÖgretimYılı = rs.Fields("ögretimyılı").Value & ""
                KurumBaşlık = rs.Fields("resmibaslık").Value & ""
                KurumMEBLogoOnay = rs.Fields("MEBlogoOnay").Value & ""
                KurumMEBLogoYolu = rs.Fields("MEBLogoYolu").Value & ""
                KurumKurumLogoOnay = rs.Fields("KurumLogoOnay").Value & ""
                KurumKurumLogoYolu = rs.Fields("KurumLogoYolu").Value & ""
                KurumDüzenAdSoyad = rs.Fields("DüzenAdSoyad").Value & ""
                KurumDüzenÜnvan = rs.Fields("Düzenünvan").Value & ""

                rs.MoveNext()
            End While
        End If

        rs.Close()
        rs = Nothing


        Exit Sub
hata:
        ' rs is released without Close, as the error may have occurred before the recordset
        ' opened.
        rs = Nothing
        Realhata(Err.Number, Err.Description)

    End Sub

    ''' <summary>
    ''' Opens the password-protected Jet 4.0 database nbtögr.mdb in the application's startup folder
    ''' and uses server-side cursors.
    ''' </summary>
    Public Sub BaglantıAc()
        On Error GoTo hata

        BaglantıHatası = False

        conn = New ADODB.Connection
        YöneticiSifre = "<YONETICI_SIFRESI>"
        VTsifre = "<VERITABANI_SIFRESI>"

        AccYolu = Application.StartupPath & "\nbtögr.mdb"
        conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password= " & VTsifre & " ;Data Source=" & AccYolu)

        conn.CursorLocation = CursorLocationEnum.adUseServer

        'Sub'un en başında BaglantıHatası = false satırı olduğu için
        'en tepede true ayarı yapmadım. Burası zaten çalıştı ise demek ki dosya yol buldu
        've açılışta ki şifre true olmaz. yazdığımız oldan olursa exitsub ile dışarı çıkar.

        Exit Sub
hata:
        'Bağlantı oluşturmaya çalışırken hata oldu ise
        If Err.Description = "Geçersiz parola." Then
            MsgBox("Parola geçersiz. Veri tabanı bağlantısı oluşturulamadı. ", vbCritical, "BAĞLANTI HATASI")
            BaglantıHatası = True
        Else
            BaglantıHatası = True
            MsgBox(Err.Description, vbCritical, "HATA")
        End If

        'Baglantihatası = True ise app kapanıyor.

        If BaglantıHatası Then
            End
        End If

    End Sub

    ''' <summary>
    ''' Requires conn to be open; afterwards conn stays Nothing until BaglantıAc builds a new one.
    ''' </summary>
    Public Sub BaglantıKapat()
        conn.Close()
        conn = Nothing
    End Sub

    ''' <summary>
    ''' Drops the table through the given connection. Failures, such as a missing table, are shown
    ''' through Realhata rather than raised, and no value is returned.
    ''' </summary>
    Public Function TabloSil(BaglantıAdı As ADODB.Connection, TabloAdı As String)
        On Error GoTo hata
        BaglantıAdı.Execute("Drop TABLE " & TabloAdı)
        Exit Function
hata:
        Realhata(Err.Number, Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the table's field list from a SELECT * recordset and compares each name with KolonAdi
    ''' using VB string equality. There is no error handler, so if the table is missing, Open fails
    ''' and the error goes to the caller.
    ''' </summary>
    Public Sub KolonKontrolEt_Ekle(ByRef Baglantiadi As ADODB.Connection, TabloAdi As String, KolonAdi As String)
        Dim Sonuc As Boolean = False
        Dim sQuery As String = ""
        Dim SorguComm As String = ""

        SorguComm = "select * from " & TabloAdi
        rs2 = New ADODB.Recordset
        rs2.Open(SorguComm, Baglantiadi, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        Dim FieldCount As Int32 = rs2.Fields.Count - 1
        For i As Integer = 0 To FieldCount
            If rs2.Fields(i).Name = KolonAdi Then
                Sonuc = True
                Exit For
            End If
        Next
        rs2.Close()
        rs2 = Nothing

        ' A missing column is added as Text; for example, calling with Kurum and "ili" on a table
        ' holding only sıra adds ili.
        If Sonuc = False Then
            sQuery = "ALTER TABLE " & TabloAdi & " ADD " & KolonAdi & " Text"
            Baglantiadi.Execute(sQuery)
        End If

        ' Runs whether or not the column already existed, so an existing column of another type is
        ' also altered to nullable Text.
        sQuery = "ALTER TABLE " & TabloAdi & " ALTER COLUMN " & KolonAdi & " Text NULL"
        Baglantiadi.Execute(sQuery)

    End Sub

    ''' <summary>
    ''' Each table is created with a single sıra Text column when absent, so KolonKontrolEt_Ekle,
    ''' which opens SELECT * on it, always finds the table. On an up-to-date database the routine
    ''' only reapplies the Text NULL alterations. TblAd is overwritten at each step.
    ''' </summary>
    Public Sub TablolarınKontrolü()


        TblAd = "Kurum"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If
        KolonKontrolEt_Ekle(conn, TblAd, "ili")
        KolonKontrolEt_Ekle(conn, TblAd, "okuladı")
        KolonKontrolEt_Ekle(conn, TblAd, "müdür")
        KolonKontrolEt_Ekle(conn, TblAd, "ögretimyılı")
        KolonKontrolEt_Ekle(conn, TblAd, "resmibaslık")
        KolonKontrolEt_Ekle(conn, TblAd, "meblogoonay")
        KolonKontrolEt_Ekle(conn, TblAd, "meblogoyolu")
        KolonKontrolEt_Ekle(conn, TblAd, "kurumlogoonay")
        KolonKontrolEt_Ekle(conn, TblAd, "kurumlogoyolu")
        KolonKontrolEt_Ekle(conn, TblAd, "düzenadsoyad")
        KolonKontrolEt_Ekle(conn, TblAd, "düzenünvan")

        TblAd = "NöbetYerleri"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If
        KolonKontrolEt_Ekle(conn, TblAd, "yeradı")
        KolonKontrolEt_Ekle(conn, TblAd, "nöbcins")
        KolonKontrolEt_Ekle(conn, TblAd, "veri1")

        TblAd = "Ögrenciler"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If
        KolonKontrolEt_Ekle(conn, TblAd, "ögrsınıf")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrno")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrad")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrsoyad")
        KolonKontrolEt_Ekle(conn, TblAd, "cinsiyet")
        KolonKontrolEt_Ekle(conn, TblAd, "Veri1")

        TblAd = "ögrencinöbetleri"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If
        KolonKontrolEt_Ekle(conn, TblAd, "nöbettarihi")
        KolonKontrolEt_Ekle(conn, TblAd, "nöbetgünü")
        KolonKontrolEt_Ekle(conn, TblAd, "nöbetyeri")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrsınıf")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrno")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrad")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrsoyad")
        KolonKontrolEt_Ekle(conn, TblAd, "ögrcins")
        KolonKontrolEt_Ekle(conn, TblAd, "Veri1")

        TblAd = "nöbetaçıklama"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If
        KolonKontrolEt_Ekle(conn, TblAd, "v1")

        'kapalı Kayıtlar

        TblAd = "tatiller"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If
        KolonKontrolEt_Ekle(conn, TblAd, "tarih")

        TblAd = "muafgünler"
        If TabloKontrol(conn, TblAd) = False Then
            conn.Execute("Create TABLE " & TblAd & " (sıra Text)")
        End If

        ' The weekday columns use the same spellings GünAdıAl returns for 1 to 5; no weekend
        ' columns are added.
        KolonKontrolEt_Ekle(conn, TblAd, "sınıf")
        KolonKontrolEt_Ekle(conn, TblAd, "PAZARTESİ")
        KolonKontrolEt_Ekle(conn, TblAd, "SALI")
        KolonKontrolEt_Ekle(conn, TblAd, "ÇARŞAMBA")
        KolonKontrolEt_Ekle(conn, TblAd, "PERŞEMBE")
        KolonKontrolEt_Ekle(conn, TblAd, "CUMA")

    End Sub

    ''' <summary>
    ''' Walks the schema rowset of tables until a TABLE_NAME equals TabloAdı, and returns False when
    ''' none match. It overwrites and closes the shared rs, so it must not be called while rs is in
    ''' use elsewhere.
    ''' </summary>
    Public Function TabloKontrol(BaglantıAdı As ADODB.Connection, TabloAdı As String) As Boolean
        Dim sonuc As Boolean = False
        rs = BaglantıAdı.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
        Do While Not (rs.EOF)
            If rs.Fields("TABLE_NAME").Value = TabloAdı Then
                sonuc = True
                Exit Do
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        Return sonuc
    End Function

End Module
