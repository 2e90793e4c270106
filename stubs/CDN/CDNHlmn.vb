' Zastępnik (stand-in) API COM Optimy, przestrzeń CDNHlmn: dokumenty magazynowe, pozycje, dostawy
' i składniki PWP na bazie zastępczej (cdn.TraNag, TraElem, TraSElem, TraSElemCechy).
Imports CDNBase

Namespace CDNHlmn

    Public Class DokumentyHaMag
        Inherits Tabela_Bazy

        Friend Sub New(pSesja As AdoSessionClass)
            MyBase.New(pSesja, "TraNag", Function(w) New DokumentHaMag(pSesja, w))
        End Sub

        Public Function AddNew() As DokumentHaMag
            Return New DokumentHaMag(Sesja, Sesja.Nowy_Wiersz("TraNag"))
        End Function

    End Class

    Public Class DokumentHaMag
        Inherits Obiekt

        Public Elementy As Kolekcja(Of ElementHaMag)
        Public Rodzaj, TypSubElementu, BlokadaSprawdzaniaStanow As Integer

        Friend Sub New(pSesja As AdoSessionClass, pW As DataRow)
            MyBase.New(pSesja, pW)
            Sesja.Dokumenty.Add(Me)
            Elementy = New Kolekcja(Of ElementHaMag)(Function() New ElementHaMag(Me, Sesja.Nowy_Wiersz("TraElem", "TrE_TrNId", W(0))))
            For Each e As DataRow In Sesja.Tabela("TraElem").Select("TrE_TrNId = " & W(0) & " AND TrE_ProdTrEId IS NULL")
                Elementy.Lista.Add(New ElementHaMag(Me, e))
            Next
        End Sub

        Public Property TypDokumentu As Integer
            Get
                Return W("TrN_TypDokumentu")
            End Get
            Set(v As Integer)
                W("TrN_TypDokumentu") = v
            End Set
        End Property

        Public Property Bufor As Integer
            Get
                Return W("TrN_Bufor")
            End Get
            Set(v As Integer)
                W("TrN_Bufor") = v
            End Set
        End Property

        Public Property DataDok As Date
            Get
                Return W("TrN_DataDok")
            End Get
            Set(v As Date)
                W("TrN_DataDok") = v
            End Set
        End Property

        Public Property DataWys As Date
            Get
                Return W("TrN_DataWys")
            End Get
            Set(v As Date)
                W("TrN_DataWys") = v
            End Set
        End Property

        Public Property DataSprzedazy As Date
            Get
                Return W("TrN_DataSprzedazy")
            End Get
            Set(v As Date)
                W("TrN_DataSprzedazy") = v
            End Set
        End Property

        Public Property MagazynZrodlowyID As Integer
            Get
                Return W("TrN_MagZrdId")
            End Get
            Set(v As Integer)
                W("TrN_MagZrdId") = v
            End Set
        End Property

        Public WriteOnly Property Podmiot As Obiekt
            Set(v As Obiekt)
                W("TrN_PodID") = v.W("Knt_KntID")
                W("TrN_PodNazwa1") = v.W("Knt_Nazwa1")
            End Set
        End Property

        Public ReadOnly Property NumerPelny As String
            Get
                Return W("TrN_NumerPelny").ToString
            End Get
        End Property

        'przed zapisem: pozycje, potem numer nowego dokumentu (zastępnik tworzy tylko PWP)
        Friend Sub Przygotuj()
            For Each e As ElementHaMag In Elementy
                e.Przygotuj()
            Next
            If W.RowState = DataRowState.Added AndAlso NumerPelny = "" Then
                W("TrN_NumerPelny") = "PWP/" & Sesja.Zapytanie("select count(*) + 1 from cdn.TraNag where TrN_TypDokumentu = @p0 and extract(year from TrN_DataDok) = @p1", TypDokumentu, DataDok.Year).Rows(0)(0) & "/" & DataDok.Year
            End If
        End Sub

    End Class

    Public Class ElementHaMag
        Inherits Obiekt

        Friend Dok As DokumentHaMag
        Public Dostawy As Kolekcja(Of DostawaElem)
        Public ProdElementy As Kolekcja(Of ProdElement)
        Public RecepturaID, WyborDostaw As Integer

        Friend Sub New(pDok As DokumentHaMag, pW As DataRow)
            MyBase.New(pDok.Sesja, pW)
            Dok = pDok
            Dostawy = New Kolekcja(Of DostawaElem)(AddressOf Nowa_Dostawa)
            For Each d As DataRow In Sesja.Tabela("TraSElem").Select("TrS_TrEId = " & ID)
                Dostawy.Lista.Add(Dostawa_Z(d))
            Next
            ProdElementy = New Kolekcja(Of ProdElement)(Function() New ProdElement(Dok, Sesja.Nowy_Wiersz("TraElem", "TrE_TrNId", Dok.W(0), "TrE_ProdTrEId", ID)))
            For Each p As DataRow In Sesja.Tabela("TraElem").Select("TrE_ProdTrEId = " & ID)
                ProdElementy.Lista.Add(New ProdElement(Dok, p))
            Next
        End Sub

        'nowa dostawa (przyjęcie) tej pozycji; UstawDostawy przestawia ją na pobranie z innej
        Private Function Nowa_Dostawa() As DostawaElem
            Dim w As DataRow = Sesja.Nowy_Wiersz("TraSElem", "TrS_TrEId", ID, "TrS_Ilosc", 0)
            w("TrS_TrSIdDost") = w(0)
            Return Dostawa_Z(w)
        End Function

        'dostawa z wiersza cdn.TraSElem; składnik PWP ma dostawy DostawaSkladnik
        Private Function Dostawa_Z(pW As DataRow) As DostawaElem
            Return If(TypeOf Me Is ProdElement, New DostawaSkladnik(Me, pW), New DostawaElem(Me, pW))
        End Function

        Public ReadOnly Property ID As Integer
            Get
                Return W(0)
            End Get
        End Property

        Public ReadOnly Property TowarID As Integer
            Get
                Return W("TrE_TwrId")
            End Get
        End Property

        Public ReadOnly Property TowarKod As String
            Get
                Return W("TrE_TwrKod")
            End Get
        End Property

        Public WriteOnly Property Towar As CDNTwrb1.Towar
            Set(v As CDNTwrb1.Towar)
                W("TrE_TwrId") = v.W("Twr_TwrID")
                W("TrE_TwrKod") = v.W("Twr_Kod")
                W("TrE_TwrNazwa") = v.W("Twr_Nazwa")
                W("TrE_Jm") = v.W("Twr_JM")
            End Set
        End Property

        Public Property Ilosc As Decimal
            Get
                Return W("TrE_IloscJM")
            End Get
            Set(v As Decimal)
                W("TrE_IloscJM") = v
            End Set
        End Property

        'cena w walucie dokumentu (PLN)
        Public Property CenaT As Decimal
            Get
                Return W("TrE_CenaWWD")
            End Get
            Set(v As Decimal)
                W("TrE_CenaWWD") = v
            End Set
        End Property

        'dostawy towaru w magazynie dokumentu do ręcznego wyboru: nowe wpisy z ilością 0
        Public Sub UstawDostawy()
            For Each r As DataRow In Sesja.Zapytanie("select s.TrS_TrSID, s.TrS_Ilosc, s.TrS_Wartosc, c.* from cdn.TraSElem s" &
                    " join cdn.TraElem e on e.TrE_TrEID = s.TrS_TrEId join cdn.TraNag n on n.TrN_TrNID = e.TrE_TrNId" &
                    " left join cdn.TraSElemCechy c on c.TsC_TrSID = s.TrS_TrSID" &
                    " where s.TrS_TrSID = s.TrS_TrSIdDost and n.TrN_Bufor = 0 and e.TrE_TwrId = @p0 and n.TrN_MagZrdId = @p1" &
                    " order by s.TrS_TrSID", TowarID, Dok.MagazynZrodlowyID).Rows
                Dim d As DostawaElem = Dostawy.AddNew
                d.W("TrS_TrSIdDost") = r("TrS_TrSID")
                d.Cena = r("TrS_Wartosc") / r("TrS_Ilosc")
                d.Wczytaj_Cechy(r)
            Next
        End Sub

        'usunięcie wpisów, które zostały z ilością 0
        Public Sub UsunDostawy()
            For Each d As DostawaElem In Dostawy.Lista.FindAll(Function(x) x.Ilosc = 0)
                Dostawy.Delete(d)
            Next
        End Sub

        Friend Overrides Sub Usun()
            For Each d As DostawaElem In Dostawy
                d.Usun()
            Next
            For Each p As ProdElement In ProdElementy
                p.Usun()
            Next
            MyBase.Usun()
        End Sub

        'przed zapisem: wartość jednostkowa nowej dostawy produktu to wartość dostaw jego składników na sztukę
        Friend Sub Przygotuj()
            Dim Wartosc_Skladnikow As Decimal = 0
            For Each p As ProdElement In ProdElementy
                p.Przygotuj()
                For Each d As DostawaElem In p.Dostawy
                    Wartosc_Skladnikow += d.Wartosc
                Next
            Next
            For Each d As DostawaElem In Dostawy
                If ProdElementy.Count > 0 AndAlso d.W.RowState = DataRowState.Added Then d.Cena = Wartosc_Skladnikow / Ilosc
                d.Przygotuj()
            Next
        End Sub

    End Class

    'składnik PWP: pozycja dokumentu wskazująca pozycję produktu (TrE_ProdTrEId)
    Public Class ProdElement
        Inherits ElementHaMag

        Friend Sub New(pDok As DokumentHaMag, pW As DataRow)
            MyBase.New(pDok, pW)
        End Sub

        Public Property JM As String
            Get
                Return W("TrE_Jm")
            End Get
            Set(v As String)
                W("TrE_Jm") = v
            End Set
        End Property

        Public Property IloscJM As Decimal
            Get
                Return Ilosc
            End Get
            Set(v As Decimal)
                Ilosc = v
            End Set
        End Property

    End Class

    'wiersz dostawy pozycji (cdn.TraSElem) z cechami (cdn.TraSElemCechy); "" to pusta cecha
    Public Class DostawaElem
        Inherits Obiekt

        Public Cecha1_Kod, Cecha1_Wartosc, Cecha2_Kod, Cecha2_Wartosc, Cecha3_Kod, Cecha3_Wartosc, Cecha4_Kod, Cecha4_Wartosc, Cecha5_Kod, Cecha5_Wartosc As String
        Public Cecha6_Kod, Cecha6_Wartosc, Cecha7_Kod, Cecha7_Wartosc, Cecha8_Kod, Cecha8_Wartosc, Cecha9_Kod, Cecha9_Wartosc, Cecha10_Kod, Cecha10_Wartosc As String
        Friend Element As ElementHaMag
        Friend Cechy As DataRow
        'wartość jednostkowa dostawy, z której pobiera
        Friend Cena As Decimal

        Friend Sub New(pElement As ElementHaMag, pW As DataRow)
            MyBase.New(pElement.Sesja, pW)
            Element = pElement
            Dim t As DataTable = Sesja.Tabela("TraSElemCechy")
            Cechy = t.Rows.Find(TrSID)
            If W.RowState = DataRowState.Added Then
                Cechy = t.Rows.Add(TrSID)
            ElseIf Ilosc <> 0 Then
                Cena = W("TrS_Wartosc") / Ilosc
            End If
            Wczytaj_Cechy(Cechy)
        End Sub

        Public ReadOnly Property TrSID As Integer
            Get
                Return W(0)
            End Get
        End Property

        Public ReadOnly Property TrSIdDost As Integer
            Get
                Return W("TrS_TrSIdDost")
            End Get
        End Property

        Public Property Ilosc As Decimal
            Get
                Return W("TrS_Ilosc")
            End Get
            Set(v As Decimal)
                W("TrS_Ilosc") = v
            End Set
        End Property

        Public ReadOnly Property Wartosc As Decimal
            Get
                Return Ilosc * Cena
            End Get
        End Property

        'numer dokumentu, który dał dostawę
        Public ReadOnly Property NumerPelny As String
            Get
                Return Sesja.Zapytanie("select n.TrN_NumerPelny from cdn.TraSElem s join cdn.TraElem e on e.TrE_TrEID = s.TrS_TrEId" &
                                       " join cdn.TraNag n on n.TrN_TrNID = e.TrE_TrNId where s.TrS_TrSID = @p0", TrSIdDost).Rows(0)(0).ToString
            End Get
        End Property

        'cechy z wiersza z kolumnami TsC_CechaN_Kod / _Wartosc (Nothing: brak cech)
        Friend Sub Wczytaj_Cechy(pWiersz As DataRow)
            For i As Integer = 1 To 10
                For Each s As String In {"_Kod", "_Wartosc"}
                    CallByName(Me, "Cecha" & i & s, CallType.Let, If(pWiersz Is Nothing, "", pWiersz("TsC_Cecha" & i & s).ToString))
                Next
            Next
        End Sub

        'przed zapisem nowego wiersza: wartość, wybór dostaw pozycji i cechy
        Friend Sub Przygotuj()
            If W.RowState <> DataRowState.Added Then Exit Sub
            W("TrS_Wartosc") = Wartosc
            W("TrS_WyborDostaw") = Element.WyborDostaw
            For i As Integer = 1 To 10
                For Each s As String In {"_Kod", "_Wartosc"}
                    Dim v As String = CallByName(Me, "Cecha" & i & s, CallType.Get)
                    Cechy("TsC_Cecha" & i & s) = IIf(v = "", DBNull.Value, v)
                Next
            Next
        End Sub

        Friend Overrides Sub Usun()
            If Cechy IsNot Nothing Then Cechy.Delete()
            MyBase.Usun()
        End Sub

    End Class

    'dostawa składnika PWP
    Public Class DostawaSkladnik
        Inherits DostawaElem

        Friend Sub New(pElement As ElementHaMag, pW As DataRow)
            MyBase.New(pElement, pW)
        End Sub

    End Class

End Namespace
