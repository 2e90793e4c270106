Imports System.Runtime.InteropServices
Imports JK_Bibliotekax_4
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'start Form1 tak jak program, na bazie zastępczej załadowanej od nowa
Public Module Pomocnik

    'linia poleceń procesu, którą czyta Command() w Form1 (Mono)
    <DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Public Function Start(Optional pTrN_TrNID As String = "") As JK_WZ_PWP.Form1
        Dim Argumenty As String() = IIf(pTrN_TrNID = "", {"JKWZPWP.exe"}, {"JKWZPWP.exe", pTrN_TrNID})
        mono_runtime_set_main_args(Argumenty.Length, Argumenty)
        Dim f As New JK_WZ_PWP.Form1
        Tabela_SQL(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "baza.sql")))
        f.Show()
        Return f
    End Function

End Module
