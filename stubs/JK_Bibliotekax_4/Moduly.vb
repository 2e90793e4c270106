' Zamiennik (replacement) modułów biblioteki JK_Bibliotekax_4: licencja, połączenie z bazą, SQL,
' komunikaty, okno statusu i logowanie do Optimy (zastępnika w stubs/CDN).
Imports Npgsql

Public Module Module_JK_Licencja

    'licencji nie da się tu mieć: zawsze wersja demo
    Public _Czy_Wersja_Demo As Boolean = True

End Module

Public Module JK_Module1

    'punkt zaczepienia do debugowania
    Public Sub oo()
    End Sub

End Module

Public Module Module_JK_Funkcje

    'connection string bazy: ustawienie JK_Polaczenie w App.config programu
    Public _Polaczenie As String = ""

    'otwiera bazę; pFormatka.Tag = True, gdy się udało, inaczej komunikat z powodem i Tag = False
    Public Sub Ustal_Connection(pFormatka As Form, pKomunikat As Boolean, pModuly As String, pSprawdz As Boolean)
        pFormatka.Tag = False
        Try
            Dim Ustawienie As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("JK_Polaczenie")
            If Ustawienie Is Nothing Then Throw New ConfigurationErrorsException("Brak ustawienia JK_Polaczenie w pliku konfiguracyjnym programu.")
            _Polaczenie = Ustawienie.ConnectionString
            Using c As New NpgsqlConnection(_Polaczenie)
                c.Open()
            End Using
            pFormatka.Tag = True
        Catch ex As Exception
            If pKomunikat Then JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Ostrzezenie, JK_Funkcje_Graficzne._Ikona.Informacja, "", "||Brak połączenia z bazą danych!||" & ex.Message, "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
        End Try
    End Sub

End Module

Public Module Module_JK_Tabele

    'jedyny punkt wejścia SQL: baza zastępcza to PostgreSQL, więc CHAR( z T-SQL idzie jako chr(
    Public Function Tabela_SQL(pSQL As String) As DataTable
        Dim t As New DataTable
        Using a As New NpgsqlDataAdapter(pSQL.Replace("CHAR(", "chr("), _Polaczenie)
            a.Fill(t)
        End Using
        Return t
    End Function

    Public Function Tabela_Select(pKolumny As String, pTabela As String, pWhere As String, pOrderBy As String, Optional pDistinct As Boolean = False, Optional pTop As Integer = 0) As DataTable
        Return Tabela_SQL("SELECT " & IIf(pDistinct, "DISTINCT ", "") & pKolumny & " FROM " & pTabela & IIf(pWhere.Trim = "", "", " WHERE " & pWhere) & IIf(pOrderBy.Trim = "", "", " ORDER BY " & pOrderBy) & IIf(pTop > 0, " LIMIT " & pTop, ""))
    End Function

End Module

Public Module JK_Funkcje_Graficzne

    Public Enum _Tlo
        Informacja
        Ostrzezenie
    End Enum

    Public Enum _Ikona
        Informacja
    End Enum

    Public Enum _Button_Ikona
        Brak
        OK
    End Enum

    Public Function JK_Image_To_Byte_Array(pObraz As Image) As Byte()
        Using m As New IO.MemoryStream
            pObraz.Save(m, Imaging.ImageFormat.Png)
            Return m.ToArray
        End Using
    End Function

End Module

Public Module Module_Komunikat

    'okno komunikatu: "|" łamie wiersze, przycisk OK; przy pSekundy > 0 zamyka się samo z wynikiem pDomyslny
    Public Function JK_Komunikat(pTlo As _Tlo, pIkona As _Ikona, pTytul As String, pTresc As String, pButton1_Tekst As String, pButton1_Ikona As _Button_Ikona,
                                 pButton2_Tekst As String, pButton2_Ikona As _Button_Ikona, pModalny As Boolean, pX As Integer, pDomyslny As DialogResult,
                                 pSekundy As Integer, pButton3_Tekst As String, pButton3_Ikona As _Button_Ikona, pWlasciciel As Form) As DialogResult
        Dim f As New Form With {.Name = "JK_Komunikat", .Text = pTytul, .StartPosition = FormStartPosition.CenterScreen, .AutoSize = True,
                                .BackColor = IIf(pTlo = _Tlo.Ostrzezenie, Color.MistyRose, Color.AliceBlue)}
        Dim l As New Label With {.Text = pTresc.Replace("|", vbCrLf), .AutoSize = True, .Padding = New Padding(20)}
        Dim b As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(20, l.PreferredSize.Height)}
        f.Controls.Add(l)
        f.Controls.Add(b)
        f.AcceptButton = b
        If pSekundy > 0 Then
            Dim t As New Timer With {.Interval = pSekundy * 1000, .Enabled = True}
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   f.DialogResult = pDomyslny
                               End Sub
        End If
        Return f.ShowDialog(pWlasciciel)
    End Function

End Module

Public Module Module_Form_Status

    Public _Bledy_Do_Logu As Boolean = False
    Private _Form_Status As Form_Status

    'okno statusu: lista opisów kolejnych kroków
    Public Class Form_Status
        Inherits Form

        Public Lista As New ListView With {.View = View.Details, .HeaderStyle = ColumnHeaderStyle.None, .Dock = DockStyle.Fill}

        Public Sub New()
            Text = "Status"
            Size = New Size(600, 300)
            Lista.Columns.Add("", 580)
            Controls.Add(Lista)
        End Sub

    End Class

    Public ReadOnly Property Form_Status_Formatka As Form_Status
        Get
            If _Form_Status Is Nothing OrElse _Form_Status.IsDisposed Then _Form_Status = New Form_Status
            Return _Form_Status
        End Get
    End Property

    Public Sub Form_Status_Kasuj_Poprzedne_Statusy()
        Form_Status_Formatka.Lista.Items.Clear()
    End Sub

    'opis zaczynający się od "#C" to błąd: na czerwono, bez znacznika, i do logu, gdy _Bledy_Do_Logu
    Public Sub Form_Status_Dodaj_Opis(pOpis As String, p2 As Boolean, p3 As String, p4 As Boolean, p5 As Boolean)
        Dim Blad As Boolean = pOpis.StartsWith("#C")
        If Blad Then pOpis = pOpis.Substring(2)
        Dim i As ListViewItem = Form_Status_Formatka.Lista.Items.Add(pOpis)
        If Blad Then
            i.ForeColor = Color.Red
            If _Bledy_Do_Logu Then IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JK_Bledy.log"), Now & " " & pOpis & vbCrLf)
        End If
        i.EnsureVisible()
    End Sub

    Public Sub Form_Status_Dodaj_Opis_Debug(pOpis As String, p2 As Boolean, p3 As String, p4 As Boolean)
        Form_Status_Dodaj_Opis(pOpis, p2, p3, p4, False)
    End Sub

    'początek (True) i koniec (False) przebiegu: okno statusu widoczne, kursor oczekiwania
    Public Sub JK_Powiedz(pStart As Boolean)
        If pStart Then Form_Status_Formatka.Show()
        Cursor.Current = IIf(pStart, Cursors.WaitCursor, Cursors.Default)
    End Sub

End Module

Public Module JK_Module_Optima

    Public JK_OPT_Login As CDNBase.Login

    'logowanie do Optimy (zastępnika na bazie programu); sesje daje potem pLogin.CreateSession
    Public Function JK_CDN_Logowanie_OPT(pModuly As String, pOperator As Object, pApp As CDNBase.ApplicationClass, ByRef pLogin As CDNBase.Login,
                                         p5 As Boolean, p6 As Object, p7 As Boolean) As Boolean
        pLogin = pApp.Login(pModuly, _Polaczenie)
        Return True
    End Function

    Public Sub Wylogowanie(pApp As Object, p2 As Boolean)
        JK_OPT_Login = Nothing
    End Sub

End Module
