Imports System.Reflection
Imports System.Runtime.InteropServices
Imports JK_Bibliotekax_4
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'start Form1 tak jak przy starcie programu, na bazie zastępczej załadowanej od nowa
Public Module Pomocnik

    'linia poleceń procesu, którą Form1 czyta przez Command() (Mono)
    <DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Public Function Start(Optional pTrN_TrNID As String = "", Optional pZamknij_Przypomnienie As Boolean = True) As JK_WZ_PWP.Form1
        Dim Argumenty As String() = IIf(pTrN_TrNID = "", {"JKWZPWP.exe"}, {"JKWZPWP.exe", pTrN_TrNID})
        mono_runtime_set_main_args(Argumenty.Length, Argumenty)
        Dim f As New JK_WZ_PWP.Form1
        Tabela_SQL(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "baza.sql")))
        If pZamknij_Przypomnienie Then Komunikat(Sub() f.Show()) Else f.Show()
        'okno na tyle szerokie, żeby widoczne kolumny siatki mieściły się bez przewijania
        f.Width = 1600
        Return f
    End Function

    'wykonuje pAkcja; okno JK_Komunikat, które się przy tym pokaże, zamyka i zwraca jego treść
    Public Function Komunikat(pAkcja As Action) As String
        Dim Tresc As String = ""
        Dim t As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler t.Tick, Sub()
                               Dim k As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "JK_Komunikat")
                               If k Is Nothing Then Exit Sub
                               Tresc = k.Controls(0).Text
                               k.Close()
                           End Sub
        pAkcja()
        t.Dispose()
        Return Tresc
    End Function

    'kliknięcie myszą komórki siatki: te same zdarzenia, w tej samej kolejności, co u użytkownika
    Public Sub Kliknij(pDGV As DataGridView, pKolumna As String, pWiersz As Integer)
        Dim r As Rectangle = pDGV.GetCellDisplayRectangle(pDGV.Columns(pKolumna).Index, pWiersz, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        For Each m As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            GetType(DataGridView).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pDGV, {e})
        Next
    End Sub

    'wartości kolumny siatki, posortowane
    Public Function Kolumna(pDGV As DataGridView, pNazwa As String) As String()
        Return pDGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(pNazwa).Value.ToString).OrderBy(Function(x) x).ToArray
    End Function

    Public Function Wiersz(pDGV As DataGridView, pKolumna As String, pWartosc As String) As Integer
        Return pDGV.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(pKolumna).Value.ToString = pWartosc).Index
    End Function

    Public Function Wartosc(pSQL As String) As Object
        Return Tabela_SQL(pSQL).Rows(0)(0)
    End Function

End Module
