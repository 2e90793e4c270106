' Zastępnik (stand-in) API COM Optimy, przestrzeń CDNBase: logowanie, sesje i kolekcje obiektów.
' Optimy nie da się tu mieć; obiekty pracują na bazie zastępczej PostgreSQL (stubs/baza.sql),
' tej samej, którą czytają siatki programu. Są tu tylko składowe, których używa JK_WZ_PWP.
Imports Npgsql

Namespace CDNBase

    Public Class Application

        'logowanie do bazy zastępczej; pPolaczenie to connection string programu
        Public Function Login(pModuly As String, pPolaczenie As String) As Login
            Return New Login With {.Polaczenie = pPolaczenie}
        End Function

    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Login

        Friend Polaczenie As String

        Public Function CreateSession() As AdoSessionClass
            Return New AdoSessionClass With {.Polaczenie = Polaczenie}
        End Function

    End Class

    'sesja: tabele bazy wczytane przy pierwszym użyciu; Save zapisuje to, co w nich zmieniono
    Public Class AdoSessionClass

        Friend Polaczenie As String
        Friend Dokumenty As New List(Of CDNHlmn.DokumentHaMag)
        Private Tabele As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)

        Public Function CreateObject(pNazwa As String) As Object
            Select Case pNazwa
                Case "CDN.DokumentyHaMag" : Return New CDNHlmn.DokumentyHaMag(Me)
                Case "CDN.Towary" : Return New Tabela_Bazy(Me, "Towary", Function(w) New CDNTwrb1.Towar(Me, w))
                Case "CDN.Kontrahenci" : Return New Tabela_Bazy(Me, "Kontrahenci", Function(w) New Obiekt(Me, w))
            End Select
            Throw New ArgumentException("Nieznany obiekt: " & pNazwa)
        End Function

        Friend Function Tabela(pNazwa As String) As DataTable
            If Not Tabele.ContainsKey(pNazwa) Then
                Dim t As New DataTable(pNazwa)
                Using a As New NpgsqlDataAdapter("select * from cdn." & pNazwa, Polaczenie)
                    a.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    a.Fill(t)
                End Using
                Tabele(pNazwa) = t
            End If
            Return Tabele(pNazwa)
        End Function

        'nowy wiersz tabeli z kolejnym ID z sekwencji cdn.id i podanymi wartościami (kolumna, wartość, ...)
        Friend Function Nowy_Wiersz(pTabela As String, ParamArray pWartosci() As Object) As DataRow
            Dim w As DataRow = Tabela(pTabela).NewRow
            w(0) = Zapytanie("select nextval('cdn.id')").Rows(0)(0)
            For i As Integer = 0 To pWartosci.Length - 1 Step 2
                w(pWartosci(i)) = pWartosci(i + 1)
            Next
            w.Table.Rows.Add(w)
            Return w
        End Function

        Friend Function Zapytanie(pSQL As String, ParamArray pParametry() As Object) As DataTable
            Dim t As New DataTable
            Using a As New NpgsqlDataAdapter(pSQL, Polaczenie)
                For i As Integer = 0 To pParametry.Length - 1
                    a.SelectCommand.Parameters.AddWithValue("p" & i, pParametry(i))
                Next
                a.Fill(t)
            End Using
            Return t
        End Function

        'zapis wszystkich zmian sesji w jednej transakcji; drugi Save zapisuje tylko to, co zmieniono po pierwszym
        Public Sub Save()
            For Each d As CDNHlmn.DokumentHaMag In Dokumenty
                d.Przygotuj()
            Next
            Using c As New NpgsqlConnection(Polaczenie)
                c.Open()
                Using tr As NpgsqlTransaction = c.BeginTransaction
                    For Each t As DataTable In Tabele.Values
                        Using a As New NpgsqlDataAdapter("select * from cdn." & t.TableName, c), b As New NpgsqlCommandBuilder(a)
                            a.AcceptChangesDuringUpdate = False
                            a.Update(t)
                        End Using
                    Next
                    tr.Commit()
                End Using
            End Using
            For Each t As DataTable In Tabele.Values
                t.AcceptChanges()
            Next
        End Sub

    End Class

    'obiekt API: wiersz W tabeli sesji
    Public Class Obiekt

        Friend Sesja As AdoSessionClass
        Friend W As DataRow

        Friend Sub New(pSesja As AdoSessionClass, pW As DataRow)
            Sesja = pSesja
            W = pW
        End Sub

        Friend Overridable Sub Usun()
            W.Delete()
        End Sub

    End Class

    'cała tabela bazy; Item bierze filtr jak w Optimie (" Twr_TwrID = 5"), brak obiektu to wyjątek
    Public Class Tabela_Bazy

        Friend Sesja As AdoSessionClass
        Private Nazwa As String
        Private Obiekt_Z As Func(Of DataRow, Object)

        Friend Sub New(pSesja As AdoSessionClass, pNazwa As String, pObiekt_Z As Func(Of DataRow, Object))
            Sesja = pSesja
            Nazwa = pNazwa
            Obiekt_Z = pObiekt_Z
        End Sub

        Public Function Item(pFiltr As String) As Object
            Dim w() As DataRow = Sesja.Tabela(Nazwa).Select(pFiltr)
            If w.Length = 0 Then Throw New ArgumentException("Nie znaleziono w " & Nazwa & ": " & pFiltr)
            Return Obiekt_Z(w(0))
        End Function

    End Class

    'kolekcja obiektów (pozycje, dostawy, składniki, receptury); Item bierze indeks albo filtr
    Public Class Kolekcja(Of T As Obiekt)
        Implements IEnumerable

        Friend Lista As New List(Of T)
        Private Nowy As Func(Of T)

        Friend Sub New(pNowy As Func(Of T))
            Nowy = pNowy
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        Public Function Item(pIndeks As Object) As T
            If TypeOf pIndeks Is String Then
                Dim o As T = Lista.Find(Function(x) x.W.Table.Select(pIndeks).Contains(x.W))
                If o Is Nothing Then Throw New ArgumentException("Nie znaleziono: " & pIndeks)
                Return o
            End If
            Return Lista(pIndeks)
        End Function

        Public Function AddNew() As T
            Dim o As T = Nowy()
            Lista.Add(o)
            Return o
        End Function

        Public Sub Delete(pObiekt As T)
            pObiekt.Usun()
            Lista.Remove(pObiekt)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator
        End Function

    End Class

End Namespace
