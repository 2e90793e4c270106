' Replaces chosen positions of one WZ document with a single new position built through a new PWP
' warehouse document. The upper grid lists documents and the lower grid lists their positions,
' with one row per delivery sub-element and up to ten features each. Picking a document sets the
' shared Current_WZ_TrnID and re-filters the position grid; a command-line ID instead hides the
' document list and fixes that ID for the whole session. In the position grid the user marks one
' main row and ticks the rows to merge, and the click handler enables saving only when both exist.
' Saving removes the ticked positions from the WZ, saves a PWP whose single item carries the main
' row's product and features with the ticked rows as components, and then adds one position of
' that product back to the WZ.
Imports CDNBase
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_JK_Struktura
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.Module_ICDN_Import
Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne

''' <summary>
''' Holds both grid helpers and the state they share. Current_WZ_TrnID is written at load and by the
''' document selection handler, and read by the position filter and the save handler; the two
''' selection flags further down gate the save button.
''' </summary>
Public Class Form1

    Dim _Application As New CDNBase.Application

    ''' <summary>
    ''' Column definitions for the position grid; filled in Form1_Load before JKDGV is built from
    ''' them, and used again to set the image of the main-row column.
    ''' </summary>
    Dim pKolumny As New JK_Bibliotekax_4.JKDGV_Class.Kolumny_Class
    ''' <summary>
    ''' Column definitions for the document grid, filled just before JKDGV_Dok is built from them.
    ''' </summary>
    Dim pKolumny_Dok As New JK_Bibliotekax_4.JKDGV_Class.Kolumny_Class
    Public JKDGV As JK_Bibliotekax_4.JKDGV_Class
    Public JKDGV_Dok As JK_Bibliotekax_4.JKDGV_Class
    ''' <summary>
    ''' Stays True until the end of Form1_Load; while it is set, DGV_DOK_SelectionChanged returns at
    ''' once, so selection events raised while the grids are built do not re-filter the positions.
    ''' </summary>
    Private _load As Boolean = True
    Dim AppGuidKey As String = ""
    ''' <summary>
    ''' ID of the WZ document whose positions are shown and edited; -1 means none is chosen, and the
    ''' value goes straight into the position grid's WHERE text, e.g. " Tre_TrNID = -1".
    ''' </summary>
    Dim Current_WZ_TrnID As Integer = -1

    ''' <summary>
    ''' Raw command-line text; a non-empty value means the form works on one fixed document given by
    ''' the caller.
    ''' </summary>
    Dim Parameters As String = ""

    Sub New()

        ' To wywołanie jest wymagane przez projektanta.
        InitializeComponent()

        ' Dodaj ewentualną inicjację po wywołaniu InitializeComponent().
        _Bledy_Do_Logu = True

        ' Ustal_Connection receives the form itself, and the check right after reads the form's
        ' Tag, so the call must leave Tag set for start-up to go on.
        Ustal_Connection(Me, True, "KB;KP", True)

        ' A Tag of False ends the whole process with End, before the Load handler runs.
        If Me.Tag = False Then
            End
        End If


    End Sub
    ''' <summary>
    ''' Builds both grids in a fixed order: position columns and helper, first position load, then
    ''' the document grid, then an extra position load in the command-line case. _load is cleared
    ''' only at the end.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SS_Dolny.Visible = True
        SS_Gorny.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo

        ' Command() returns everything after the program name as one string; an empty string
        ' selects the interactive mode with the document list.
        Parameters = Command()

        SplitContainer1.Panel1MinSize = 50
        SplitContainer1.Panel2MinSize = 50

        ' With an ID on the command line, the document panel is collapsed and the ID is fixed for
        ' the session. The string is converted to Integer implicitly, so "1234" gives 1234 and
        ' text that cannot be converted throws here.
        If Parameters.Trim <> "" Then
            SplitContainer1.Panel1Collapsed = True
            Current_WZ_TrnID = Parameters
        End If

        ' Lets pending window messages run so the form can paint before the slower grid set-up and
        ' queries below.
        System.Windows.Forms.Application.DoEvents()

        AppGuidKey = Guid.NewGuid.ToString()

        ' Each entry pairs a grid column with a SELECT expression and an alias; the alias is the
        ' column name used by the Cells(...) lookups in the handlers, e.g. "TwrGlowny" and
        ' "Tre_TreID".
        With pKolumny
            ' Hidden key columns come first, and Zablokuj_Pokazanie_Kolumny True keeps the user
            ' from showing them. Tre_TreID identifies the WZ element; it is matched against
            ' element IDs when the main position is found and when positions are deleted.
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "Tre_TreID",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = False,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .DGV_Zablokuj_Pokazanie_Kolumny = True,
                               .SQL_DataColumn_Select = "Tre_TreID",
                               .SQL_DataColumn_Alias = "Tre_TreID"})

            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "Tre_TrNID",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = False,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .DGV_Zablokuj_Pokazanie_Kolumny = True,
                               .SQL_DataColumn_Select = "Tre_TrNID",
                               .SQL_DataColumn_Alias = "Tre_TrNID"})

            ' Product ID of the position; the save handler uses it to fetch the product for each
            ' recipe component.
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "Tre_TwrID",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = False,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .DGV_Zablokuj_Pokazanie_Kolumny = True,
                               .SQL_DataColumn_Select = "Tre_TwrID",
                               .SQL_DataColumn_Alias = "Tre_TwrID"})


            ' Source delivery ID of the sub-element. Unlike its neighbours it is not locked, so
            ' the user can show it. The save handler matches component deliveries against it.
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "Trs_TrSIdDost",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = False,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .DGV_Zablokuj_Pokazanie_Kolumny = False,
                               .SQL_DataColumn_Select = "Trs_TrSIdDost",
                               .SQL_DataColumn_Alias = "Trs_TrSIdDost"})


            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "TrS_WyborDostaw",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = False,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .DGV_Zablokuj_Pokazanie_Kolumny = True,
                               .SQL_DataColumn_Select = "TrS_WyborDostaw",
                               .SQL_DataColumn_Alias = "TrS_WyborDostaw"})


            'wybór towaru głównego
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleCenter,
                               .DGV_ColumnHeaderText = "Towar główny",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = True,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Image,
                               .SQL_DataColumn_Select = "select cast(null as image) as TwrGlowny",
                               .SQL_DataColumn_Typ_Danych = JKDGV_Class.Kolumny_Class.Kolumna_Class.SQL_DataColumn_Typ_Danych_Enum.IMAGE,
                               .SQL_DataColumn_Alias = "TwrGlowny"})
            'kod towaru  
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "Kod towaru",
                               .DGV_Display_Format = "",
                               .DGV_DomyslnieWidoczna = True,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .SQL_DataColumn_Select = "Tre_TwrKod",
                               .SQL_DataColumn_Alias = "Tre_TwrKod"})
            'nazwa towaru   
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                               .DGV_ColumnHeaderText = "Nazwa towaru",
                               .DGV_DomyslnieWidoczna = True,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .SQL_DataColumn_Select = "Tre_TwrNazwa",
                               .SQL_DataColumn_Alias = "Tre_TwrNazwa"})
            'jm towaru   
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleCenter,
                               .DGV_ColumnHeaderText = "JM",
                               .DGV_DomyslnieWidoczna = True,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .SQL_DataColumn_Select = "TrE_Jm",
                               .SQL_DataColumn_Alias = "TrE_Jm"})
            'ilość zapotrzebowana wg pozycji WZ  
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleRight,
                               .DGV_ColumnHeaderText = "Ilość",
                               .DGV_DomyslnieWidoczna = True,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Display_Format = "# ### ##0.00",
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .SQL_DataColumn_Select = "Tre_IloscJM",
                               .SQL_DataColumn_Alias = "Tre_IloscJM"})

            'ilość zapotrzebowana wg pozycji WZ i cechy pozycji
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleRight,
                               .DGV_ColumnHeaderText = "Ilość wg cechy",
                               .DGV_DomyslnieWidoczna = True,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Display_Format = "# ### ##0.00",
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .SQL_DataColumn_Select = "TrS_Ilosc",
                               .SQL_DataColumn_Alias = "TrS_Ilosc"})

            'Cena  
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                               .DGV_CellAlignment = DataGridViewContentAlignment.MiddleRight,
                               .DGV_ColumnHeaderText = "Cena",
                               .DGV_DomyslnieWidoczna = False,
                               .DGV_TylkoDoOdczytu = True,
                               .DGV_ToolTipText = "",
                               .DGV_WrapMode = True,
                               .DGV_Display_Format = "# ### ##0.00",
                               .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                               .SQL_DataColumn_Select = "TrE_CenaWWD",
                               .SQL_DataColumn_Alias = "TrE_CenaWWD"})

            ' Ten feature slots, matching the Cecha1..Cecha10 fields. Each slot adds a text column
            ' and a locked hidden ID column, and only slots 1 to 3 are visible by default.
            For i = 1 To 10
                ' The SELECT text joins code and value with CR LF, so with wrap mode on the cell
                ' shows them on two lines. For i = 4 it reads TsC_Cecha4_Kod + CHAR(13) + CHAR(10)
                ' + TsC_Cecha4_Wartosc with alias Cecha_04, because "#0" gives 4 and "00" gives
                ' 04.
                .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                           .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                           .DGV_ColumnHeaderText = "Cecha " & i,
                           .DGV_Display_Format = "",
                           .DGV_DomyslnieWidoczna = i <= 3,
                           .DGV_TylkoDoOdczytu = True,
                           .DGV_ToolTipText = "",
                           .DGV_WrapMode = True,
                           .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                           .SQL_DataColumn_Select = "select TsC_Cecha" & Format(i, "#0") & "_Kod + CHAR(13) + CHAR(10) + TsC_Cecha" & Format(i, "#0") & "_Wartosc ",
                           .SQL_DataColumn_Alias = "Cecha_" & Format(i, "00")})

                ' Alias Cecha_NN_DeAId, e.g. Cecha_10_DeAId for i = 10.
                .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {
                           .DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft,
                           .DGV_ColumnHeaderText = "Cecha" & i & "_DeAId",
                           .DGV_Display_Format = "",
                           .DGV_DomyslnieWidoczna = False,
                           .DGV_TylkoDoOdczytu = True,
                           .DGV_ToolTipText = "",
                           .DGV_WrapMode = True,
                           .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard,
                           .DGV_Zablokuj_Pokazanie_Kolumny = True,
                           .SQL_DataColumn_Select = "TsC_Cecha" & Format(i, "#0") & "_DeAId",
                           .SQL_DataColumn_Alias = "Cecha_" & Format(i, "00") & "_DeAId"})

            Next




        End With


        ' Rows come one per sub-element. The inner join drops elements with no TraSElem row and
        ' repeats an element that has several, so one Tre_TreID can appear on more than one grid
        ' row. The left join keeps sub-elements without a feature row, leaving their feature
        ' columns NULL.
        Dim aFrom As String = " CDN.TraElem" &
                              " INNER JOIN CDN.TraSElem ON CDN.TraElem.TrE_TrEID = CDN.TraSElem.TrS_TrEId" &
                              " LEFT OUTER JOIN CDN.TraSElemCechy ON CDN.TraSElem.TrS_TrSID = CDN.TraSElemCechy.TsC_TrSID "

        ' The WHERE text is fixed from Current_WZ_TrnID at this moment: -1 in interactive mode, or
        ' the command-line ID. Later changes go through DataSource_Where in the document selection
        ' handler.
        JKDGV = New JK_Bibliotekax_4.JKDGV_Class(DGV,
                                                      pKolumny,
                              New CheckBox With {.Name = "CheckBox_EitOnGrid", .Checked = False},
                              Nothing,
                              Nothing,
                              Nothing,
                              New CheckBox With {.Name = "CheckBox_AutoSzukanie", .Checked = True},
                              Button_Odswiez,
                              True,
                              Nothing,
                              Nothing,
                              Nothing,
                              Nothing,
                              Nothing,
                              JKDGV_Class.DataSource_Type_Enum.SQL,
                              Nothing,
                              aFrom,
                              " Tre_TrnID = " & Current_WZ_TrnID,
                              "",
                              False,
                              -1,
                              Nothing,
                              Nothing)

        ' The save button is also registered with the grid helper; the click handler further down
        ' sets its Enabled state too, so both write to it.
        JKDGV.Dodaj_Control_Do_EnabledAfterCheck(Button_Zapisz)

        ' Hides the row delete, add, copy and edit menu entries; with every column read-only, the
        ' grid changes only through the main-row and tick clicks.
        JKDGV.Ukryj_Menu("TSMI_Cells_Usun")
        JKDGV.Ukryj_Menu("TSMI_Cells_UsunZaznaczone")
        JKDGV.Ukryj_Menu("TSMI_Cells_Dodaj")
        JKDGV.Ukryj_Menu("TSMI_Cells_DodajKopie")
        JKDGV.Ukryj_Menu("TSMI_Cells_Edytuj")

        ' Gives the main-row column its initial image, because the query returns NULL there. The
        ' click handler later swaps between this image and the OK image and keeps the real state
        ' in each cell's Tag.
        pKolumny.Zmien_Parametry_Kolumny(DGV, "TwrGlowny", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, My.Resources.Resources.ZAMKNIJ_16x16, False, Nothing, Nothing)

        JKDGV.Odswiez_DGV(True, Nothing, False)

        'KOLUMNY DOKUMENTU 

        With pKolumny_Dok

            ' Trn_TrnID is hidden and locked; DGV_DOK_SelectionChanged reads it to set
            ' Current_WZ_TrnID.
            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {.DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft, .DGV_ColumnHeaderText = "Trn_TrnID", .DGV_Display_Format = "", .DGV_DomyslnieWidoczna = False, .DGV_TylkoDoOdczytu = True, .DGV_ToolTipText = "", .DGV_WrapMode = True, .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard, .DGV_Zablokuj_Pokazanie_Kolumny = True, .SQL_DataColumn_Select = "Trn_TrnID", .SQL_DataColumn_Alias = "Trn_TrnID"})

            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {.DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft, .DGV_ColumnHeaderText = "Kontrahent", .DGV_Display_Format = "", .DGV_DomyslnieWidoczna = True, .DGV_TylkoDoOdczytu = True, .DGV_ToolTipText = "", .DGV_WrapMode = True, .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard, .SQL_DataColumn_Select = "TrN_PodNazwa1", .SQL_DataColumn_Alias = "TrN_PodNazwa1"})

            .AddNew(New JKDGV_Class.Kolumny_Class.Kolumna_Class With {.DGV_CellAlignment = DataGridViewContentAlignment.MiddleLeft, .DGV_ColumnHeaderText = "Numer pełny", .DGV_Display_Format = "", .DGV_DomyslnieWidoczna = True, .DGV_TylkoDoOdczytu = True, .DGV_ToolTipText = "", .DGV_WrapMode = True, .DGV_Typ_Kolumny = JKDGV_Class.DGV_Typ_Kolumny_Enum.Standard, .SQL_DataColumn_Select = "TrN_NumerPelny", .SQL_DataColumn_Alias = "TrN_NumerPelny"})

        End With

        ' Reads straight from cdn.TraNag with an empty WHERE text here.
        JKDGV_Dok = New JK_Bibliotekax_4.JKDGV_Class(DGV_DOK,
                                                         pKolumny_Dok,
                                     New CheckBox With {.Name = "CheckBox_EitOnGrid", .Checked = False},
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     New CheckBox With {.Name = "CheckBox_AutoSzukanie", .Checked = True},
                                     Button_Odswiez,
                                     True,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     JKDGV_Class.DataSource_Type_Enum.SQL,
                                     Nothing,
                                     "cdn.TraNag",
                                     "",
                                     "",
                                     False,
                                     -1,
                                     Nothing,
                                     Nothing)



        ' Same menu entries hidden as on the position grid.
        JKDGV_Dok.Ukryj_Menu("TSMI_Cells_Usun")
        JKDGV_Dok.Ukryj_Menu("TSMI_Cells_UsunZaznaczone")
        JKDGV_Dok.Ukryj_Menu("TSMI_Cells_Dodaj")
        JKDGV_Dok.Ukryj_Menu("TSMI_Cells_DodajKopie")
        JKDGV_Dok.Ukryj_Menu("TSMI_Cells_Edytuj")

        ' Loads the document list, and ClearSelection right after leaves no document picked; any
        ' selection events raised here are ignored because _load is still True.
        JKDGV_Dok.Odswiez_DGV(True, Nothing, False)
        DGV_DOK.ClearSelection()

        ' With a command-line ID the position grid is loaded once more, after the document grid
        ' exists; its WHERE text still holds that ID from construction.
        If Parameters.Trim <> "" Then
            JKDGV.Odswiez_DGV(True, Nothing, False)
        End If

        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Informacja, JK_Funkcje_Graficzne._Ikona.Informacja, "", "||Pamietaj!!!||aby po każdej zmienie wprowadzonej w bezpośrednio w Optimie|odświeżyć dane w aplikacji!!!", "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, 5, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)

        ' From here on, document selection changes re-filter the positions.
        _load = False

        oo()

    End Sub

    ''' <summary>
    ''' The order is fixed. Ticked positions are deleted from the WZ and saved, then the PWP is
    ''' built and saved, then a position of the main product is added to the WZ and saved again.
    ''' Each save commits on its own, so an error after the first save leaves the WZ without the
    ''' ticked positions and without the new one.
    ''' </summary>
    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        ' Demo mode stops before any login or document change.
        If _Czy_Wersja_Demo Then
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Ostrzezenie, JK_Funkcje_Graficzne._Ikona.Informacja, "", "||Wersja demo nie generuje dokumentów!", "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
            Exit Sub
        End If

        ' Disabled for the whole run so a second click cannot start another pass; it is disabled
        ' again at the end, and only the row clicks enable it afterwards.
        Button_Zapisz.Enabled = False

        JK_Powiedz(True) : TS_ProgressBar.Visible = True : TSL_Status.Visible = True
        TSL_Status.Text = "Rozpoczynam generowanie danych..."
        ' Earlier statuses are cleared so the log shows only this run.
        Form_Status_Kasuj_Poprzedne_Statusy()
        Dim aAppOptima As New CDNBase.ApplicationClass
        ' All document work happens only after a successful login; on failure the handler goes
        ' straight to the refresh below.
        If JK_CDN_Logowanie_OPT("KB;HA+", Nothing, aAppOptima, JK_OPT_Login, False, Nothing, False) = True Then 'profil pracownika bez sprawdzania 

            Try
                ' _Optima is the session that holds the WZ; it is saved twice, after the deletions
                ' and after the new position is added.
                Dim _Optima As CDNBase.AdoSessionClass = JK_OPT_Login.CreateSession()
                Dim DokMag As CDNHlmn.DokumentyHaMag = _Optima.CreateObject("CDN.DokumentyHaMag")
                Dim Doc_WZ As CDNHlmn.DokumentHaMag = DokMag.Item("Trn_TrnID = " & Current_WZ_TrnID)
                Dim Elem_WZ As CDNHlmn.ElementHaMag = Nothing

                ' Takes the first row whose main-row Tag is True, and the click handler keeps at
                ' most one such row. The button is enabled only when one exists, so Elem_WZ is
                ' expected to be set after this loop.
                For Each Row As DataGridViewRow In DGV.Rows
                    If Row.Cells("TwrGlowny").Tag = True Then
                        Elem_WZ = Doc_WZ.Elementy.Item(" Tre_TreID = " & Row.Cells("Tre_TreID").Value)
                        Exit For
                    End If
                Next

                Form_Status_Dodaj_Opis_Debug("Wybrana pozycja WZ jako główna:" & Elem_WZ.TowarKod, False, "", False)

                Form_Status_Dodaj_Opis_Debug("zapamiętanie cech wybranej pozycji WZ...", False, "", False)
                ' Holds {code, value} string pairs of the main position's features in slot order,
                ' with empty codes skipped.
                Dim ListaWierszy_Cechy As New ArrayList

                'tak by pobrać elementy tabeli cech... 
                'trzeba pobrać dostawę i iterować po cechach 

                If Elem_WZ.Dostawy.Count > 0 Then
                    ' Only the first delivery of the main position is read for features.
                    Dim Dost_WZ_Elem As CDNHlmn.DostawaElem = Elem_WZ.Dostawy.Item(0)

                    ' Empty slots are skipped, so the list is compacted. With Cecha1 = A, Cecha2
                    ' empty and Cecha3 = C, the list holds A then C, and further down they land in
                    ' Cecha1 and Cecha2 of the new delivery.
                    If Dost_WZ_Elem.Cecha1_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha1_Kod.Trim, Dost_WZ_Elem.Cecha1_Wartosc})
                    If Dost_WZ_Elem.Cecha2_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha2_Kod.Trim, Dost_WZ_Elem.Cecha2_Wartosc})
                    If Dost_WZ_Elem.Cecha3_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha3_Kod.Trim, Dost_WZ_Elem.Cecha3_Wartosc})
                    If Dost_WZ_Elem.Cecha4_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha4_Kod.Trim, Dost_WZ_Elem.Cecha4_Wartosc})
                    If Dost_WZ_Elem.Cecha5_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha5_Kod.Trim, Dost_WZ_Elem.Cecha5_Wartosc})
                    If Dost_WZ_Elem.Cecha6_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha6_Kod.Trim, Dost_WZ_Elem.Cecha6_Wartosc})
                    If Dost_WZ_Elem.Cecha7_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha7_Kod.Trim, Dost_WZ_Elem.Cecha7_Wartosc})
                    If Dost_WZ_Elem.Cecha8_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha8_Kod.Trim, Dost_WZ_Elem.Cecha8_Wartosc})
                    If Dost_WZ_Elem.Cecha9_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha9_Kod.Trim, Dost_WZ_Elem.Cecha9_Wartosc})
                    If Dost_WZ_Elem.Cecha10_Kod.Trim <> "" Then ListaWierszy_Cechy.Add(New String() {Dost_WZ_Elem.Cecha10_Kod.Trim, Dost_WZ_Elem.Cecha10_Wartosc})

                End If

                ' Product of the main position; it becomes both the PWP item and the new WZ
                ' position.
                Dim Val_TwrId As Integer = Elem_WZ.TowarID
                Form_Status_Dodaj_Opis_Debug("generowanie dokumentu PWP (wybór grceptury (PdR_TwrId = " & Val_TwrId & ") AND (PdR_Domyslna = 1) ) ...", False, "", False)

                ' Looks for the product's recipe flagged as default. If none exists, one is added
                ' and the same query is run again, so Rows(0) below has a row.
                Dim Tabela_Recepta As DataTable = Tabela_Select("PdR_PdRId", "CDN.ProdReceptury", "(PdR_TwrId = " & Val_TwrId & ") AND (PdR_Domyslna = 1)", "", False, 0)
                If Tabela_Recepta.Rows.Count = 0 Then
                    'dodanie Receptury...
                    Form_Status_Dodaj_Opis_Debug("dodanie brakującej receptury...", False, "", False)

                    ' The recipe is added in its own session and saved at once, so the repeated
                    ' query sees it before the PWP session starts.
                    Dim o_Session As AdoSessionClass = JK_OPT_Login.CreateSession
                    Dim o_Towar As CDNTwrb1.Towar = o_Session.CreateObject("CDN.Towary").Item(" Twr_TwrID = " & Val_TwrId)
                    Dim o_Receptura As CDNTwrb1.Receptura = o_Towar.RecepturyColl.AddNew
                    o_Receptura.Kod = "JK_WZ_PWP"
                    o_Receptura.Nazwa = "Receptura dodana przez JK_WZ_PWP"
                    o_Receptura.Domyslna = 1
                    o_Session.Save()

                    Tabela_Recepta = Tabela_Select("PdR_PdRId", "CDN.ProdReceptury", "(PdR_TwrId = " & Val_TwrId & ") AND (PdR_Domyslna = 1)", "", False, 0)
                End If

                Form_Status_Dodaj_Opis_Debug("generowanie dokumentu PWP...", False, "", False)

                ' A separate session for the PWP, so its save does not depend on the WZ session
                ' _Optima.
                Dim _Optima_PWP As CDNBase.AdoSessionClass = JK_OPT_Login.CreateSession()
                Dim DokMag_PWP As CDNHlmn.DokumentyHaMag = _Optima_PWP.CreateObject("CDN.DokumentyHaMag")
                Dim Doc_PWP As CDNHlmn.DokumentHaMag = DokMag_PWP.AddNew
                Doc_PWP.Rodzaj = 317000
                Doc_PWP.TypDokumentu = 317
                Doc_PWP.TypSubElementu = 2       'żeby podstawiala
                Doc_PWP.BlokadaSprawdzaniaStanow = 1 'żeby umożliwic zapis przy ujemnym stanie (nie masz odpowiedniej dostawy) 
                ' Bufor is 1 while the document is built and is set to 0 just before it is saved.
                Doc_PWP.Bufor = 1
                ' Dates and source warehouse are copied from the WZ.
                Doc_PWP.DataSprzedazy = Doc_WZ.DataSprzedazy
                Doc_PWP.DataWys = Doc_WZ.DataWys
                Doc_PWP.DataDok = Doc_WZ.DataDok

                Form_Status_Dodaj_Opis_Debug("generowanie dokumentu PWP (ustalenie magazynu ID: " & Doc_WZ.MagazynZrodlowyID & ")...", False, "", False)
                Doc_PWP.MagazynZrodlowyID = Doc_WZ.MagazynZrodlowyID
                Doc_PWP.Podmiot = _Optima_PWP.CreateObject("CDN.Kontrahenci").Item(" Knt_KntID = 1")

                Form_Status_Dodaj_Opis_Debug("przepisanie wybranego towaru do PWP...", False, "", False)

                ' Takes the first matching recipe if several are flagged default.
                Dim PdR_PdRId As Integer = Tabela_Recepta.Rows(0)("PdR_PdRId")
                Dim Elem_PWP_New As CDNHlmn.ElementHaMag = Doc_PWP.Elementy.AddNew
                ' One unit of the main product, matching the quantity 1 used for its delivery and
                ' for the new WZ position.
                Elem_PWP_New.Ilosc = 1

                ' Product and recipe are set inside their own Try so that oo() runs before the
                ' error is passed on to the outer handler, which logs it.
                Try

                    Elem_PWP_New.Towar = _Optima_PWP.CreateObject("CDN.Towary").Item(" Twr_TwrID = " & Val_TwrId)
                    Elem_PWP_New.RecepturaID = PdR_PdRId

                Catch ex As Exception
                    oo()
                    Throw
                End Try

                Form_Status_Dodaj_Opis_Debug("kasowanie poprzednich pozycji receptury...", False, "", False)

                ' Walks backwards so that each deletion leaves the indexes still to be visited in
                ' place. Afterwards the item holds no components, and the loop further down adds
                ' one per ticked row.
                For i As Integer = Elem_PWP_New.ProdElementy.Count - 1 To 0 Step -1
                    Elem_PWP_New.ProdElementy.Delete(Elem_PWP_New.ProdElementy.Item(i))

                Next


                Form_Status_Dodaj_Opis_Debug("kasowanie pozycji WZ...", False, "", False)

                ' Keys are grid row indexes of the ticked rows and are used to index DGV.Rows
                ' below, so the grid must not be reloaded or re-sorted while this handler runs.
                Dim Lista_Elementow_WZ_Selected As Dictionary(Of Integer, JK_Bibliotekax_4.JKDGV_Class.JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class) = JKDGV.GetChecked_Dictionary

                For Each _Element_WZ As KeyValuePair(Of Integer, JK_Bibliotekax_4.JKDGV_Class.JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class) In Lista_Elementow_WZ_Selected
                    'usunięcie pozycji z WZ
                    For i As Integer = Doc_WZ.Elementy.Count - 1 To 0 Step -1
                        ' Deletes each WZ element whose ID equals the row's Tre_TreID, walking
                        ' backwards for the same index reason. When two ticked rows share a
                        ' Tre_TreID, the second pass finds nothing left to delete.
                        If Doc_WZ.Elementy.Item(i).ID = DGV.Rows(_Element_WZ.Key).Cells("Tre_TreID").Value Then
                            Doc_WZ.Elementy.Delete(Doc_WZ.Elementy.Item(i))
                        End If
                    Next
                Next


                Form_Status_Dodaj_Opis_Debug("zapis WZ po kasowaniu pozycji...", False, "", False)
                ' Commits the deletions.
                _Optima.Save()


                Form_Status_Dodaj_Opis_Debug("uzupełnienie cech w PWP wybranej pozycji WZ...", False, "", False)

                ' Delivery choice is switched on for the item before its deliveries are set up.
                Elem_PWP_New.WyborDostaw = 1
                'dostawy musza być ustawione po wybraniu cechy jako linku... 
                Elem_PWP_New.UstawDostawy()

                ' Dostawa is declared as Object, so its Cecha fields are resolved at run time.
                Dim Dostawa As Object = Elem_PWP_New.Dostawy.AddNew
                Dostawa.Ilosc = 1

                For I As Integer = 0 To ListaWierszy_Cechy.Count - 1
                    Select Case I
                        Case 0
                            Dostawa.Cecha1_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha1_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 1
                            Dostawa.Cecha2_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha2_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 2
                            Dostawa.Cecha3_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha3_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 3
                            Dostawa.Cecha4_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha4_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 4
                            Dostawa.Cecha5_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha5_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 5
                            Dostawa.Cecha6_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha6_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 6
                            Dostawa.Cecha7_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha7_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 7
                            Dostawa.Cecha8_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha8_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 8
                            Dostawa.Cecha9_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha9_Wartosc = ListaWierszy_Cechy(I)(1)
                        Case 9
                            Dostawa.Cecha10_Kod = ListaWierszy_Cechy(I)(0)
                            Dostawa.Cecha10_Wartosc = ListaWierszy_Cechy(I)(1)
                    End Select

                Next

                Elem_PWP_New.UsunDostawy()

                Form_Status_Dodaj_Opis_Debug("ustawienie cech pozycji PWP...", False, "", False)

                'dodanie produktów receptury
                For Each _Element_WZ As KeyValuePair(Of Integer, JK_Bibliotekax_4.JKDGV_Class.JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class) In Lista_Elementow_WZ_Selected

                    ' One component per ticked row: product from Tre_TwrID, unit from the JM
                    ' column, and quantity from TrS_Ilosc, the sub-element quantity rather than
                    ' the whole position's Tre_IloscJM.
                    Dim ProdElement As CDNHlmn.ProdElement = Elem_PWP_New.ProdElementy.AddNew
                    ProdElement.Towar = _Optima_PWP.CreateObject("CDN.Towary").Item(" Twr_TwrID = " & DGV.Rows(_Element_WZ.Key).Cells("Tre_TwrID").Value)
                    ' Grid column names are matched without regard to case, so "Tre_JM" finds the
                    ' column aliased TrE_Jm.
                    ProdElement.JM = DGV.Rows(_Element_WZ.Key).Cells("Tre_JM").Value
                    ProdElement.IloscJM = DGV.Rows(_Element_WZ.Key).Cells("TrS_Ilosc").Value

                    ProdElement.UstawDostawy()


                    ' Sets the quantity only on deliveries whose source ID equals the row's
                    ' Trs_TrSIdDost and whose own TrSID differs from it. With Trs_TrSIdDost = 50
                    ' and TrS_Ilosc = 3, a delivery with TrSIdDost 50 and TrSID 77 gets 3, and one
                    ' with TrSID 50 is left alone.
                    For Each _Dostawa As CDNHlmn.DostawaSkladnik In ProdElement.Dostawy
                        If _Dostawa.TrSID <> DGV.Rows(_Element_WZ.Key).Cells("Trs_TrSIdDost").Value And _Dostawa.TrSIdDost = DGV.Rows(_Element_WZ.Key).Cells("Trs_TrSIdDost").Value Then
                            _Dostawa.Ilosc = DGV.Rows(_Element_WZ.Key).Cells("TrS_Ilosc").Value

                        End If
                    Next

                    ProdElement.UsunDostawy()

                Next


                ' Bufor 0 is set only now, after all items and components are in place.
                Doc_PWP.TypSubElementu = 2       'żeby podstawiala
                Doc_PWP.Bufor = 0

                Form_Status_Dodaj_Opis_Debug("zapis PWP...", False, "", False)
                ' This save has to come before the WZ position below, which finds its delivery by
                ' the PWP's NumerPelny.
                _Optima_PWP.Save()


                Form_Status_Dodaj_Opis_Debug("dodanie pozycji do WZ...", False, "", False)

                'po zapisie jest pozycja PWP.. 
                'dodanie zbiorczej pozycji WZ 

                Dim New_Elem_WZ As CDNHlmn.ElementHaMag = Doc_WZ.Elementy.AddNew
                ' Added through _Optima, the WZ session, so it is saved with the WZ.
                New_Elem_WZ.Towar = _Optima.CreateObject("CDN.Towary").Item(" Twr_TwrID = " & Val_TwrId)

                New_Elem_WZ.Ilosc = 1

                New_Elem_WZ.UstawDostawy()

                ' Among the deliveries offered for the product, the one from the new PWP (same
                ' NumerPelny) gets quantity 1 and its Wartosc becomes CenaT; if several match, the
                ' last one sets the price.
                For Each _Dostawa As CDNHlmn.DostawaElem In New_Elem_WZ.Dostawy
                    If _Dostawa.NumerPelny = Doc_PWP.NumerPelny Then
                        _Dostawa.Ilosc = 1
                        New_Elem_WZ.CenaT = _Dostawa.Wartosc
                    End If
                Next

                New_Elem_WZ.UsunDostawy()


                Form_Status_Dodaj_Opis_Debug("zapis WZ po dodaniu pozycji do WZ...", False, "", False)
                ' Second commit of the WZ.
                _Optima.Save()


                Form_Status_Dodaj_Opis_Debug("podpięcie dokumentów powiązanych...", False, "", False)
                Form_Status_Dodaj_Opis_Debug("koniec generowania dokumentów.", False, "", False)

                oo()

            Catch ex As Exception
                ' Any error in the steps above lands here. Saves already done stay committed, and
                ' the message goes to the status log, whose window gets focus.
                Form_Status_Dodaj_Opis("#CBlad! => " & ex.Message, False, "", False, False)
                Form_Status_Formatka.Focus()

            End Try

            ' Logout runs after both success and error, but only when the login above succeeded.
            Wylogowanie(Nothing, False)
            TS_ProgressBar.Visible = False : TSL_Status.Visible = True : TSL_Status.Text = "Zakonczono generowanie."

        End If

        Button_Zapisz.Enabled = False

        ' Clears the filters and reloads the document list. ClearSelection can raise
        ' SelectionChanged, which in interactive mode sets Current_WZ_TrnID back to -1 and reloads
        ' the positions.
        JKDGV_Dok.Usun_Filtry_DGV()
        JKDGV_Dok.Odswiez_DGV(True, Nothing, False)
        DGV_DOK.ClearSelection()

        Form_Status_Dodaj_Opis("Zakonczono generowanie.", False, "", False, False)
        JK_Powiedz(False)

    End Sub
    ''' <summary>
    ''' True while one position row is marked as main.
    ''' </summary>
    Dim Czy_Jest_Wybrany_TwrGlowny As Boolean = False
    ''' <summary>
    ''' True while at least one position row is ticked in Column_CheckBox.
    ''' </summary>
    Dim Czy_Jest_Wybrany_Twr As Boolean = False

    ''' <summary>
    ''' Two columns react to clicks: the main-row image column, which works like a radio button, and
    ''' Column_CheckBox, whose ticks choose the rows to merge. A click on any other cell only
    ''' recomputes the button from the current flags.
    ''' </summary>
    Private Sub DGV_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGV.CellMouseClick

        'jeśli w rzędzie nie jest 0
        If DGV.Rows.Count > 0 Then
            ' RowIndex -1 is the header row, which is ignored.
            If e.RowIndex > -1 Then
                If DGV.Columns(e.ColumnIndex).Name = "TwrGlowny" Then
                    'jeśli w rzędzie nie ma kropki to ją ustaw i udtaw tag = true
                    If IsNothing(DGV.Rows(e.RowIndex).Cells("TwrGlowny").Tag) Or DGV.Rows(e.RowIndex).Cells("TwrGlowny").Tag = False Then
                        ' Marking a new main row unmarks any other: its image goes back to the
                        ' close icon and its Tag to False, so at most one Tag stays True.
                        For Each x As DataGridViewRow In DGV.Rows
                            If x.Index <> e.RowIndex And x.Cells("TwrGlowny").Tag = True Then
                                x.Cells("TwrGlowny").Value = JK_Image_To_Byte_Array(My.Resources.Resources.ZAMKNIJ_16x16)
                                x.Cells("TwrGlowny").Tag = False
                            End If
                        Next
                        ' Value holds the image as a byte array for display, while Tag holds the
                        ' state that the save handler reads.
                        DGV.Rows(e.RowIndex).Cells("TwrGlowny").Value = JK_Image_To_Byte_Array(My.Resources.Resources.OK_16x16)
                        DGV.Rows(e.RowIndex).Cells("TwrGlowny").Tag = True

                        Czy_Jest_Wybrany_TwrGlowny = True
                    Else
                        ' Clicking the marked row unmarks it, and the flag is then recomputed from
                        ' all rows.
                        DGV.Rows(e.RowIndex).Cells("TwrGlowny").Value = JK_Image_To_Byte_Array(My.Resources.Resources.ZAMKNIJ_16x16)
                        DGV.Rows(e.RowIndex).Cells("TwrGlowny").Tag = False
                        Czy_Jest_Wybrany_TwrGlowny = False
                        For Each r As DataGridViewRow In DGV.Rows
                            If r.Cells("TwrGlowny").Tag = True Then
                                Czy_Jest_Wybrany_TwrGlowny = True
                                Exit For
                            End If
                        Next
                    End If

                End If


                ' The flag is rebuilt from all rows, with DBNull counted as unticked; the scan
                ' stops at the first ticked row.
                If DGV.Columns(e.ColumnIndex).Name = "Column_CheckBox" Then 'czy nie ma żadnego zaznaczonego checkboxa ... 
                    Czy_Jest_Wybrany_Twr = False
                    For Each r As DataGridViewRow In DGV.Rows
                        If Not (IsDBNull(r.Cells("Column_CheckBox").Value)) Then
                            If r.Cells("Column_CheckBox").Value = True Then
                                Czy_Jest_Wybrany_Twr = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Saving needs both a main row and at least one checked row. Both flags are set
                ' only in this handler; a reload of the rows clears them.
                Button_Zapisz.Enabled = Czy_Jest_Wybrany_TwrGlowny And Czy_Jest_Wybrany_Twr

            End If
        End If


    End Sub
    Private Sub DGV_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DGV.DataBindingComplete
        ' Reloaded rows carry no main flag and no tick, so neither choice survives a reload.
        If e.ListChangedType <> ComponentModel.ListChangedType.Reset Then Exit Sub
        Czy_Jest_Wybrany_TwrGlowny = False : Czy_Jest_Wybrany_Twr = False : Button_Zapisz.Enabled = False
    End Sub
    Private Sub DGV_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles DGV.RowPrePaint

        If e.RowIndex > -1 Then

        End If


    End Sub
    Private Sub DGV_DOK_SelectionChanged(sender As Object, e As EventArgs) Handles DGV_DOK.SelectionChanged

        If _load = True Then Exit Sub

        ' Without a command-line ID the picked document drives the filter; with one, the filter is
        ' rebuilt from the fixed ID whatever is selected.
        If Parameters.Trim = "" Then

            If DGV_DOK.SelectedCells.Count > 0 Then

                ' Uses the row of the first selected cell, e.g. a document whose Trn_TrnID is 812
                ' gives the filter " Tre_TrNID = 812".
                Current_WZ_TrnID = DGV_DOK.Rows(DGV_DOK.SelectedCells(0).RowIndex).Cells("Trn_TrnID").Value
                JKDGV.DataSource_Where = " Tre_TrNID = " & Current_WZ_TrnID

            Else
                ' No selection falls back to -1, the same value as at start-up.
                Current_WZ_TrnID = -1

                JKDGV.DataSource_Where = " Tre_TrNID = " & Current_WZ_TrnID
            End If
        Else

            JKDGV.DataSource_Where = " Tre_TrNID = " & Current_WZ_TrnID
        End If


        ' Reloads the positions even when the ID did not change; if this rebinds the grid with a
        ' reset, DGV_DataBindingComplete clears both save flags.
        JKDGV.Odswiez_DGV(True, Nothing, False)

    End Sub
    Private Sub DGV_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DGV.CellValueChanged
    End Sub


End Class
