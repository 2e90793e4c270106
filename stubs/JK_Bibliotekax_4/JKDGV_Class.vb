' Zamiennik (replacement) JKDGV_Class z biblioteki JK_Bibliotekax_4: siatka DataGridView budowana
' z listy kolumn i czytana z bazy zapytaniem z tych kolumn, z kolumną zaznaczania Column_CheckBox
' i menu kontekstowym do pokazywania i ukrywania kolumn.
Public Class JKDGV_Class

    Public Enum DGV_Typ_Kolumny_Enum
        Standard
        Image
    End Enum

    Public Enum DataSource_Type_Enum
        SQL
    End Enum

    Public Class Kolumny_Class
        Inherits List(Of Kolumna_Class)

        Public Class Kolumna_Class

            Public Enum SQL_DataColumn_Typ_Danych_Enum
                Standard
                IMAGE
            End Enum

            Public DGV_CellAlignment As DataGridViewContentAlignment
            Public DGV_ColumnHeaderText, DGV_Display_Format, DGV_ToolTipText As String
            Public DGV_DomyslnieWidoczna, DGV_TylkoDoOdczytu, DGV_WrapMode, DGV_Zablokuj_Pokazanie_Kolumny As Boolean
            Public DGV_Typ_Kolumny As DGV_Typ_Kolumny_Enum
            'wyrażenie albo podzapytanie ("select ...") kolumny i jego alias
            Public SQL_DataColumn_Select, SQL_DataColumn_Alias As String
            Public SQL_DataColumn_Typ_Danych As SQL_DataColumn_Typ_Danych_Enum

        End Class

        Public Sub AddNew(pKolumna As Kolumna_Class)
            Add(pKolumna)
        End Sub

        'zamiennik obsługuje tylko obraz pokazywany w pustych komórkach kolumny (pObraz)
        Public Sub Zmien_Parametry_Kolumny(pDGV As DataGridView, pNazwa As String, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object,
                                           pObraz As Image, p10 As Boolean, p11 As Object, p12 As Object)
            If pObraz IsNot Nothing Then pDGV.Columns(pNazwa).DefaultCellStyle.NullValue = pObraz
        End Sub

    End Class

    Public Class JK_Dictionary_DataGridViewRow

        Public Class DataGridViewRow_DataRow_Class
            Public DataGridViewRow As DataGridViewRow
            Public DataRow As DataRow
        End Class

    End Class

    Private DGV As DataGridView
    Private Kolumny As Kolumny_Class
    Private DataSource_From, DataSource_OrderBy As String
    Private Kontrolki_EnabledAfterCheck As New List(Of Control)
    Public DataSource_Where As String

    'z parametrów konstruktora zamiennik używa siatki, kolumn, przycisku odświeżania, kolumny zaznaczania i FROM/WHERE/ORDER BY
    Public Sub New(pDGV As DataGridView, pKolumny As Kolumny_Class, pCheckBox_EditOnGrid As CheckBox, p4 As Object, p5 As Object, p6 As Object,
                   pCheckBox_AutoSzukanie As CheckBox, pButton_Odswiez As Button, pKolumna_CheckBox As Boolean, p10 As Object, p11 As Object, p12 As Object,
                   p13 As Object, p14 As Object, pDataSource_Type As DataSource_Type_Enum, p16 As Object, pDataSource_From As String, pDataSource_Where As String,
                   pDataSource_OrderBy As String, p20 As Boolean, p21 As Integer, p22 As Object, p23 As Object)
        DGV = pDGV
        Kolumny = pKolumny
        DataSource_From = pDataSource_From
        DataSource_Where = pDataSource_Where
        DataSource_OrderBy = pDataSource_OrderBy
        DGV.AutoGenerateColumns = False
        DGV.ContextMenuStrip = New ContextMenuStrip
        For Each k As Kolumny_Class.Kolumna_Class In Kolumny
            Dim c As DataGridViewColumn = IIf(k.DGV_Typ_Kolumny = DGV_Typ_Kolumny_Enum.Image, New DataGridViewImageColumn, New DataGridViewTextBoxColumn)
            c.Name = k.SQL_DataColumn_Alias
            c.DataPropertyName = k.SQL_DataColumn_Alias
            c.HeaderText = k.DGV_ColumnHeaderText
            c.ToolTipText = k.DGV_ToolTipText
            c.Visible = k.DGV_DomyslnieWidoczna
            c.ReadOnly = k.DGV_TylkoDoOdczytu
            c.DefaultCellStyle.Format = k.DGV_Display_Format
            c.DefaultCellStyle.Alignment = k.DGV_CellAlignment
            c.DefaultCellStyle.WrapMode = IIf(k.DGV_WrapMode, DataGridViewTriState.True, DataGridViewTriState.False)
            DGV.Columns.Add(c)
            If Not k.DGV_Zablokuj_Pokazanie_Kolumny Then
                Dim m As New ToolStripMenuItem(k.DGV_ColumnHeaderText) With {.Name = "TSMI_Kolumna_" & c.Name, .CheckOnClick = True, .Checked = c.Visible}
                AddHandler m.CheckedChanged, Sub() c.Visible = m.Checked
                DGV.ContextMenuStrip.Items.Add(m)
            End If
        Next
        'kolumna tylko do odczytu: zaznaczenie zmienia Zaznacz (pod Mono edycja komórki nadpisywała je przy zmianie bieżącej komórki)
        If pKolumna_CheckBox Then DGV.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = "Column_CheckBox", .HeaderText = "", .ReadOnly = True})
        AddHandler pButton_Odswiez.Click, Sub() Odswiez_DGV(True, Nothing, False)
        'zaznaczenie przy CellMouseDown, czyli zanim formatka dostanie CellMouseClick
        AddHandler DGV.CellMouseDown, AddressOf Zaznacz
        AddHandler DGV.CellFormatting, AddressOf Formatuj
    End Sub

    'pusta komórka kolumny obrazów pokazuje obraz NullValue jej stylu
    Private Sub Formatuj(sender As Object, e As DataGridViewCellFormattingEventArgs)
        Dim k As DataGridViewColumn = DGV.Columns(e.ColumnIndex)
        If IsDBNull(e.Value) AndAlso TypeOf k Is DataGridViewImageColumn Then
            e.Value = k.DefaultCellStyle.NullValue
            e.FormattingApplied = True
        End If
    End Sub

    Private Sub Zaznacz(sender As Object, e As DataGridViewCellMouseEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse DGV.Columns(e.ColumnIndex).Name <> "Column_CheckBox" Then Exit Sub
        Dim c As DataGridViewCell = DGV.Rows(e.RowIndex).Cells(e.ColumnIndex)
        c.Value = Not (c.Value = True)
        Dim Jest_Zaznaczony As Boolean = GetChecked_Dictionary.Count > 0
        For Each k As Control In Kontrolki_EnabledAfterCheck
            k.Enabled = Jest_Zaznaczony
        Next
    End Sub

    'kontrolka dostępna tylko wtedy, gdy jakiś wiersz jest zaznaczony
    Public Sub Dodaj_Control_Do_EnabledAfterCheck(pKontrolka As Control)
        Kontrolki_EnabledAfterCheck.Add(pKontrolka)
    End Sub

    Public Sub Ukryj_Menu(pNazwa As String)
        For Each i As ToolStripItem In DGV.ContextMenuStrip.Items.Find(pNazwa, True)
            i.Visible = False
        Next
    End Sub

    'zaznaczone wiersze według indeksu wiersza siatki
    Public Function GetChecked_Dictionary() As Dictionary(Of Integer, JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class)
        Dim d As New Dictionary(Of Integer, JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class)
        For Each r As DataGridViewRow In DGV.Rows
            If r.Cells("Column_CheckBox").Value = True Then
                d.Add(r.Index, New JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class With {.DataGridViewRow = r, .DataRow = CType(r.DataBoundItem, DataRowView).Row})
            End If
        Next
        Return d
    End Function

    Public Sub Usun_Filtry_DGV()
        If DGV.DataSource IsNot Nothing Then CType(DGV.DataSource, DataTable).DefaultView.RowFilter = ""
    End Sub

    'przeładowanie z bazy: SELECT z kolumn (Select zaczynający się od "select" to podzapytanie), FROM, WHERE, ORDER BY
    Public Sub Odswiez_DGV(p1 As Boolean, p2 As Object, p3 As Boolean)
        Dim s As String = String.Join(", ", Kolumny.Select(Function(k) IIf(k.SQL_DataColumn_Select.Trim.ToLower.StartsWith("select"), "(" & k.SQL_DataColumn_Select & ")", k.SQL_DataColumn_Select) & " AS """ & k.SQL_DataColumn_Alias & """"))
        DGV.DataSource = Tabela_Select(s, DataSource_From, DataSource_Where, DataSource_OrderBy)
        'wysokość wierszy według treści (cechy "kod⏎wartość" w dwóch wierszach)
        DGV.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
    End Sub

End Class
