Imports JK_Bibliotekax_4
Imports Xunit

''' <summary>
''' Runs each test against a fresh Form1 started through Pomocnik.Start, which reloads baza.sql.
''' Tests also share the static _Czy_Wersja_Demo flag and Application.OpenForms, so the
''' assembly-level attribute in Pomocnik keeps them from running in parallel.
''' </summary>
Public Class Testy

    <Fact>
    Public Sub Start_pokazuje_liste_dokumentow_i_przypomnienie_ktore_samo_sie_zamyka()
        Dim Czas As Stopwatch = Stopwatch.StartNew
        ' With pZamknij_Przypomnienie False, the Komunikat timer does not close the reminder, so
        ' it must close on its own before Start returns.
        Dim f = Start(pZamknij_Przypomnienie:=False)
        ' Passes only if Start takes at least five seconds, which it does when Show waits for the
        ' reminder to close.
        Assert.True(Czas.Elapsed.TotalSeconds >= 5)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(x) x.Name = "JK_Komunikat")
        Assert.True(f.SS_Gorny.Visible And f.SS_Dolny.Visible)
        ' Kolumna sorts the values, so this array is in alphabetical order, not grid order.
        Assert.Equal({"PZ/1/2026", "WZ/1/2026", "WZ/2/2026"}, Kolumna(f.DGV_DOK, "TrN_NumerPelny"))
        Assert.False(f.DGV_DOK.Columns("Trn_TrnID").Visible)
        ' Started without a command-line document, the form leaves the delivery grid empty.
        Assert.Equal(0, f.DGV.Rows.Count)
    End Sub

    <Fact>
    Public Sub Wybor_dokumentu_pokazuje_jego_dostawy_z_cechami()
        Dim f = Start()
        ' Setting CurrentCell selects the document, and the form reloads DGV with that document's
        ' delivery rows.
        f.DGV_DOK.CurrentCell = f.DGV_DOK.Rows(Wiersz(f.DGV_DOK, "TrN_NumerPelny", "WZ/1/2026")).Cells("TrN_NumerPelny")
        ' NOGA appears twice because it is one line with two deliveries, which gives two grid
        ' rows.
        Assert.Equal({"KRZ-01", "NOGA", "NOGA", "OPARCIE", "SIEDZ"}, Kolumna(f.DGV, "Tre_TwrKod"))
        ' Cecha_01 holds the feature code and value separated by CRLF, and an empty string where
        ' there is none; the empty string sorts first.
        Assert.Equal({"", "KOLOR" & vbCrLf & "Dąb", "KOLOR" & vbCrLf & "Dąb", "KOLOR" & vbCrLf & "Orzech", "TKANINA" & vbCrLf & "Len"}, Kolumna(f.DGV, "Cecha_01"))
    End Sub

    <Fact>
    Public Sub Dokument_z_linii_polecen_zwija_liste_i_zostaje_przy_wyborze()
        ' "3" reaches Form1 through the command line that Start sets.
        Dim f = Start("3")
        Assert.True(f.SplitContainer1.Panel1Collapsed)
        Assert.Equal({"BLAT", "NOGA", "STOL"}, Kolumna(f.DGV, "Tre_TwrKod"))
        f.DGV_DOK.CurrentCell = f.DGV_DOK.Rows(Wiersz(f.DGV_DOK, "TrN_NumerPelny", "WZ/1/2026")).Cells("TrN_NumerPelny")
        ' With a document from the command line, choosing another one in the list leaves the grid
        ' on document 3.
        Assert.Equal({"BLAT", "NOGA", "STOL"}, Kolumna(f.DGV, "Tre_TwrKod"))
    End Sub

    <Fact>
    Public Sub Kolumny_ukryte_mozna_pokazac_a_zablokowanych_nie_ma_w_menu()
        Dim f = Start("2")
        ' The column menu items are named TSMI_Kolumna_ followed by the column name; clicking one
        ' toggles that column's visibility.
        Dim Menu As ToolStripItemCollection = f.DGV.ContextMenuStrip.Items
        Assert.False(f.DGV.Columns("TrE_CenaWWD").Visible)
        Menu("TSMI_Kolumna_TrE_CenaWWD").PerformClick()
        Assert.True(f.DGV.Columns("TrE_CenaWWD").Visible)
        Menu("TSMI_Kolumna_TrE_CenaWWD").PerformClick()
        Assert.False(f.DGV.Columns("TrE_CenaWWD").Visible)
        Assert.NotNull(Menu("TSMI_Kolumna_Cecha_10"))
        ' Looking up a key that is absent in a ToolStripItemCollection returns Nothing, so these
        ' asserts check that blocked columns have no menu item.
        Assert.Null(Menu("TSMI_Kolumna_Tre_TreID"))
        Assert.Null(Menu("TSMI_Kolumna_Cecha_01_DeAId"))
        Assert.Null(Menu("TSMI_Kolumna_TrS_WyborDostaw"))
        Assert.Equal("# ### ##0.00", f.DGV.Columns("Tre_IloscJM").DefaultCellStyle.Format)
    End Sub

    <Fact>
    Public Sub Odswiez_pokazuje_zmiany_z_bazy()
        Dim f = Start("3")
        ' Adds a line with one delivery to document 3 and a new header 4; neither grid shows them
        ' until refresh.
        Tabela_SQL("insert into cdn.TraElem (TrE_TrEID, TrE_TrNId, TrE_TwrKod) values (34, 3, 'OPARCIE'); insert into cdn.TraSElem (TrS_TrSID, TrS_TrEId) values (304, 34);" &
                   "insert into cdn.TraNag (TrN_TrNID, TrN_NumerPelny) values (4, 'WZ/3/2026')")
        f.Button_Odswiez.PerformClick()
        Assert.Equal({"BLAT", "NOGA", "OPARCIE", "STOL"}, Kolumna(f.DGV, "Tre_TwrKod"))
        Assert.Contains("WZ/3/2026", Kolumna(f.DGV_DOK, "TrN_NumerPelny"))
    End Sub

    <Fact>
    Public Sub Towar_glowny_i_zaznaczony_wiersz_wlaczaja_generowanie()
        Dim f = Start("2")
        ' The icon cell's value is compared byte for byte with the resource image converted to a
        ' byte array.
        Dim OK As Byte() = JK_Image_To_Byte_Array(JK_WZ_PWP.My.Resources.Resources.OK_16x16)
        Dim ZAMKNIJ As Byte() = JK_Image_To_Byte_Array(JK_WZ_PWP.My.Resources.Resources.ZAMKNIJ_16x16)
        Kliknij(f.DGV, "TwrGlowny", 0)
        Assert.Equal(OK, f.DGV.Rows(0).Cells("TwrGlowny").Value)
        ' A main product alone is not enough; Save also needs a checked row.
        Assert.False(f.Button_Zapisz.Enabled)
        Kliknij(f.DGV, "Column_CheckBox", 3)
        Assert.True(f.Button_Zapisz.Enabled)
        Kliknij(f.DGV, "TwrGlowny", 1)
        ' Marking row 1 as main moves the mark, so row 0 goes back to the ZAMKNIJ icon.
        Assert.Equal(ZAMKNIJ, f.DGV.Rows(0).Cells("TwrGlowny").Value)
        Assert.True(f.Button_Zapisz.Enabled)
        Kliknij(f.DGV, "TwrGlowny", 1)
        ' Clicking the main row again clears the mark, which disables Save even though row 3 is
        ' still checked.
        Assert.False(f.Button_Zapisz.Enabled)
        Kliknij(f.DGV, "TwrGlowny", 1)
        Kliknij(f.DGV, "Column_CheckBox", 3)
        ' Main product on row 1 but no checked row, so Save stays disabled.
        Assert.False(f.Button_Zapisz.Enabled)
        'po przeładowaniu wierszy (wybór w liście) nie ma już towaru głównego ani zaznaczeń
        Kliknij(f.DGV, "Column_CheckBox", 3)
        Assert.True(f.Button_Zapisz.Enabled)
        f.DGV_DOK.CurrentCell = f.DGV_DOK.Rows(Wiersz(f.DGV_DOK, "TrN_NumerPelny", "WZ/2/2026")).Cells("TrN_NumerPelny")
        ' Selecting in the list clears the main product and the checks, so Save turns off.
        Assert.False(f.Button_Zapisz.Enabled)
        Kliknij(f.DGV, "Column_CheckBox", 2)
        ' A checked row without a main product does not enable Save.
        Assert.False(f.Button_Zapisz.Enabled)
    End Sub

    'towar główny KRZ-01 i zaznaczone SIEDZ i OPARCIE na WZ/1/2026
    Private Function Wybor_Do_Generowania() As JK_WZ_PWP.Form1
        Dim f = Start("2")
        ' Rows are found by product code because Wiersz returns the index of the first row that
        ' matches.
        Kliknij(f.DGV, "TwrGlowny", Wiersz(f.DGV, "Tre_TwrKod", "KRZ-01"))
        Kliknij(f.DGV, "Column_CheckBox", Wiersz(f.DGV, "Tre_TwrKod", "SIEDZ"))
        Kliknij(f.DGV, "Column_CheckBox", Wiersz(f.DGV, "Tre_TwrKod", "OPARCIE"))
        Assert.True(f.Button_Zapisz.Enabled)
        Return f
    End Function

    Private Sub Generuj_Z_Licencja(f As JK_WZ_PWP.Form1)
        ' Generation runs only with demo mode off; Finally turns it back on even if the click
        ' throws, so later tests start in demo mode.
        _Czy_Wersja_Demo = False
        Try
            f.Button_Zapisz.PerformClick()
        Finally
            _Czy_Wersja_Demo = True
        End Try
    End Sub

    <Fact>
    Public Sub Wersja_demo_nie_zmienia_dokumentow()
        Dim f = Wybor_Do_Generowania()
        Assert.Contains("Wersja demo nie generuje dokumentów!", Komunikat(Sub() f.Button_Zapisz.PerformClick()))
        ' 3 headers and 14 lines are the counts loaded from baza.sql, so nothing was written.
        Assert.Equal(3L, Wartosc("select count(*) from cdn.TraNag"))
        Assert.Equal(14L, Wartosc("select count(*) from cdn.TraElem"))
    End Sub

    <Fact>
    Public Sub Generowanie_tworzy_PWP_i_zamienia_pozycje_WZ()
        Dim f = Wybor_Do_Generowania()
        Generuj_Z_Licencja(f)
        Dim Statusy = Form_Status_Formatka.Lista.Items.Cast(Of ListViewItem)
        Assert.DoesNotContain(Statusy, Function(i) i.ForeColor = Color.Red)
        Assert.Contains(Statusy, Function(i) i.Text = "koniec generowania dokumentów.")
        Assert.Equal("Zakonczono generowanie.", f.TSL_Status.Text)
        Assert.False(f.Button_Zapisz.Enabled)
        ' After generation finishes, the Optima login is left at Nothing.
        Assert.Null(JK_Module_Optima.JK_OPT_Login)

        ' The only header of type 317 is taken as the generated document; Rows(0) throws if none
        ' was created.
        Dim PWP As DataRow = Tabela_SQL("select * from cdn.TraNag where TrN_TypDokumentu = 317").Rows(0)
        Assert.Equal("PWP/1/2026", PWP("TrN_NumerPelny"))
        Assert.Equal({1, 1, #12/10/2026#}, {PWP("TrN_MagZrdId"), PWP("TrN_PodID"), PWP("TrN_DataDok")})
        'pozycje WZ i PWP z dostawami, cechami 1 i 2 i numerem dokumentu, z którego dostawa pochodzi;
        'cechy z pól 1 i 3 dostawy KRZ-01 na WZ trafiają do pól 1 i 2 dostawy PWP
        Dim Pozycje = Tabela_SQL("select case when TrE_TrNId = 2 then 'WZ' when TrE_ProdTrEId is null then 'PWP' else 'PWP skladnik' end, TrE_TwrKod, TrE_IloscJM, TrE_CenaWWD, TrS_Ilosc, TrS_Wartosc," &
            " TsC_Cecha1_Kod, TsC_Cecha1_Wartosc, TsC_Cecha2_Kod, TsC_Cecha2_Wartosc, (select TrN_NumerPelny from cdn.TraSElem d join cdn.TraElem de on de.TrE_TrEID = d.TrS_TrEId" &
            " join cdn.TraNag on TrN_TrNID = de.TrE_TrNId where d.TrS_TrSID = s.TrS_TrSIdDost) from cdn.TraElem join cdn.TraSElem s on TrS_TrEId = TrE_TrEID" &
            " left join cdn.TraSElemCechy on TsC_TrSID = TrS_TrSID where TrE_TrNId in (2, " & PWP("TrN_TrNID") & ") order by 1, 2, 6").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))
        ' Each line is the row's values joined by single spaces, so a null gives a double space.
        ' The WZ loses SIEDZ and OPARCIE, which become PWP components worth 50 + 30 = 80. A new WZ
        ' KRZ-01 line worth 80.00 takes its delivery from PWP/1/2026.
        Assert.Equal({"PWP KRZ-01 1.0000  1.0000 80.00 KOLOR Dąb PARTIA P1 PWP/1/2026",
                      "PWP skladnik OPARCIE 1.0000  1.0000 30.00     PZ/1/2026",
                      "PWP skladnik SIEDZ 1.0000  1.0000 50.00 TKANINA Len   PZ/1/2026",
                      "WZ KRZ-01 1.0000 80.00 1.0000 80.00 KOLOR Dąb PARTIA P1 PWP/1/2026",
                      "WZ KRZ-01 1.0000 250.00 1.0000 150.00 KOLOR Dąb   PZ/1/2026",
                      "WZ NOGA 6.0000 35.00 2.0000 44.00 KOLOR Orzech   PZ/1/2026",
                      "WZ NOGA 6.0000 35.00 4.0000 80.00 KOLOR Dąb   PZ/1/2026"}, Pozycje)
        ' Generation leaves exactly one default recipe with code JK_WZ_PWP for product 1.
        Assert.Equal(1L, Wartosc("select count(*) from cdn.ProdReceptury where PdR_TwrId = 1 and PdR_Kod = 'JK_WZ_PWP' and PdR_Domyslna = 1"))
    End Sub

    <Fact>
    Public Sub Blad_generowania_pokazuje_przyczyne_i_program_dziala_dalej()
        Dim f = Wybor_Do_Generowania()
        ' Removing the WZ header makes generation fail partway through.
        Tabela_SQL("delete from cdn.TraNag where TrN_TrNID = 2")
        Generuj_Z_Licencja(f)
        ' Single requires exactly one red error entry in the status list.
        Dim Blad As ListViewItem = Form_Status_Formatka.Lista.Items.Cast(Of ListViewItem).Single(Function(i) i.ForeColor = Color.Red)
        Assert.StartsWith("Blad! => ", Blad.Text)
        ' The same error text, followed by CRLF, is the last entry in JK_Bledy.log.
        Assert.EndsWith(Blad.Text & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JK_Bledy.log")))
        Assert.Null(JK_Module_Optima.JK_OPT_Login)
        ' The list is still refreshed after the error, now without WZ/1/2026.
        Assert.Equal({"PZ/1/2026", "WZ/2/2026"}, Kolumna(f.DGV_DOK, "TrN_NumerPelny"))
    End Sub

    <Fact>
    Public Sub Blad_przy_towarze_PWP_przerywa_generowanie_zanim_zmieni_WZ()
        Dim f = Wybor_Do_Generowania()
        ' Adds a recipe and deletes product 1, so the PWP product step fails.
        Tabela_SQL("insert into cdn.ProdReceptury values (2, 1, 'STD', 'Krzesło', 1); delete from cdn.Towary where Twr_TwrID = 1")
        Generuj_Z_Licencja(f)
        Assert.Contains(Form_Status_Formatka.Lista.Items.Cast(Of ListViewItem), Function(i) i.ForeColor = Color.Red AndAlso i.Text.Contains("Twr_TwrID = 1"))
        ' The WZ still has its original 4 lines, so the failure stopped generation before the WZ
        ' was changed.
        Assert.Equal(4L, Wartosc("select count(*) from cdn.TraElem where TrE_TrNId = 2"))
    End Sub

End Class
