' Zastępnik (stand-in) API COM Optimy, przestrzeń CDNTwrb1: towary i ich receptury (cdn.Towary, cdn.ProdReceptury).
Imports CDNBase

Namespace CDNTwrb1

    Public Class Towar
        Inherits Obiekt

        Public RecepturyColl As Kolekcja(Of Receptura)

        Friend Sub New(pSesja As AdoSessionClass, pW As DataRow)
            MyBase.New(pSesja, pW)
            RecepturyColl = New Kolekcja(Of Receptura)(Function() New Receptura(Sesja, Sesja.Nowy_Wiersz("ProdReceptury", "PdR_TwrId", W(0))))
        End Sub

    End Class

    Public Class Receptura
        Inherits Obiekt

        Friend Sub New(pSesja As AdoSessionClass, pW As DataRow)
            MyBase.New(pSesja, pW)
        End Sub

        Public Property Kod As String
            Get
                Return W("PdR_Kod")
            End Get
            Set(v As String)
                W("PdR_Kod") = v
            End Set
        End Property

        Public Property Nazwa As String
            Get
                Return W("PdR_Nazwa")
            End Get
            Set(v As String)
                W("PdR_Nazwa") = v
            End Set
        End Property

        Public Property Domyslna As Integer
            Get
                Return W("PdR_Domyslna")
            End Get
            Set(v As Integer)
                W("PdR_Domyslna") = v
            End Set
        End Property

    End Class

End Namespace
