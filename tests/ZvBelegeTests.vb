Imports System.IO

Public Class ZvBelegeTests
    Private ReadOnly ab As New Date(2026, 1, 1)
    Private ReadOnly bis As New Date(2026, 1, 31)
    Private Const Insert As String = "insert into edoka_zv.dbo.zvbelege_data (nrdot00, nrauf00, nrdoc00, nrpar00, datum) select nrdot00, nrauf00, nrdoc00, nrpar00, datum from [zvbelege_import] where "

    <Fact>
    Public Sub Fehlende_Dokumente_des_Bereichs_ab_und_bis_eingeschlossen()
        Dim journal As String = Starte("zv", ab, bis, 0, 1)
        Assert.Contains("Ende Vergleichstabellen generieren", journal)
        Assert.Contains("-> Total Datensätze: 2", journal)
        Assert.Contains("-----> 2 Insert-Statements generiert", journal)
        Assert.Equal({Insert & "nrdot00='F1' and nrauf00='A1' and nrdoc00='X1'",
                      Insert & "nrdot00='F2' and nrauf00='A''2' and nrdoc00='X2'"}, Script(1, "ZV_Ins_Fehlende_Dokumente"))
    End Sub

    <Fact>
    Public Sub Ueberzaehlige_Dokumente()
        Dim journal As String = Starte("zv", ab, bis, 0, 2)
        Assert.Contains("---> 2 Delete-Statements generiert", journal)
        Assert.Equal({"Delete from edoka_zv.dbo.zvbelege_data where nrdot00='U''2'  and nrauf00='A2'  and nrdoc00='X2'",
                      "Delete from edoka_zv.dbo.zvbelege_data where nrdot00='U1'  and nrauf00='A1'  and nrdoc00='X1'"}, Script(2, "ZV_Del_Ueberzaehlige_Dokumente"))
    End Sub

    <Fact>
    Public Sub Doppelte_Dokumente_geloescht_und_einmal_eingefuegt()
        Dim journal As String = Starte("zv", ab, bis, 0, 3)
        Assert.Contains("-> Total Datensätze: 4", journal)
        Assert.Contains("---> 2 Delete-Statements generiert", journal)
        Assert.Contains("-----> 2 Insert-Statements generiert", journal)
        Assert.Equal({"Delete from edoka_zv.dbo.zvbelege_data where nrdot00='D1'  and nrauf00='A1'  and nrdoc00='X1'",
                      "Delete from edoka_zv.dbo.zvbelege_data where nrdot00='D2'  and nrauf00='A2'  and nrdoc00='X2'"}, Script(3, "ZV_Del_Doppelte_Dokumente"))
        Assert.Equal({Insert & "nrdot00='D1' and nrauf00='A1' and nrdoc00='X1'",
                      Insert & "nrdot00='D2' and nrauf00='A2' and nrdoc00='X2'"}, Script(4, "ZV_Ins_Einzelne_Dokumente"))
    End Sub

    <Fact>
    Public Sub Attributabgleich_nur_fuer_abweichende_Spalten()
        Dim journal As String = Starte("zv", ab, bis, 0, 4)
        Assert.Contains("---> Anzahl Update-Statements generiert: 3", journal)
        Assert.Equal({"Update edoka_zv.dbo.zvbelege_data set nrpar00='P''2' where nrdot00='H1'  and nrauf00='A1'  and nrdoc00='X1'",
                      "Update edoka_zv.dbo.zvbelege_data set datum='2026-01-10' where nrdot00='H2'  and nrauf00='A2'  and nrdoc00='X2'",
                      "Update edoka_zv.dbo.zvbelege_data set nrpar00='' where nrdot00='H3'  and nrauf00='A3'  and nrdoc00='X3'"}, Script(5, "ZV_Attribut_Update"))
        Assert.Contains("Update Attribute in EDOKA_ZV", File.ReadAllText(Directory.GetFiles(Scriptpfad(), "5_*")(0)))
    End Sub

    <Fact>
    Public Sub Nicht_zugeordnete_Dokumente()
        Dim journal As String = Starte("zv", ab, bis, 0, 5)
        Assert.Contains("---> Anzahl nicht zugeordnete Partner_Inhaber: 2", journal)
        Assert.Equal({"U'2, A2, X2, P8", "U1, A1, X1, P9"}, Script(6, "ZV_Nicht_zuget_Partner_Inhaber"))
    End Sub

    <Fact>
    Public Sub Bereich_ohne_Dokumente_schreibt_keine_Datei()
        Assert.Contains("-> Total Datensätze: 0", Starte("zv", New Date(2030, 1, 1), New Date(2030, 1, 31), 0, 1, 2, 3, 4, 5))
        Assert.Empty(Directory.GetFiles(Scriptpfad()))
        Assert.Contains("-> Total Datensätze: 0", Starte("host", New Date(2030, 1, 1), New Date(2030, 1, 31), 0, 1, 2, 3, 4, 5))
        Assert.Empty(Directory.GetFiles(Scriptpfad()))
    End Sub

    <Fact>
    Public Sub Datenbankfehler_im_Journal_ohne_Absturz_und_ohne_Datei()
        Dim datei As String = New ColdAbgleich.Parameters().ApplicationPath() & "Parameters.xml"
        Dim original As String = File.ReadAllText(datei)
        File.WriteAllText(datei, original.Replace("127.0.0.1,14330", "127.0.0.1,1;Connect Timeout=1"))
        Try
            For Each register As String In {"zv", "host"}
                Dim journal As String = Starte(register, ab, bis, 0, 1, 2, 3, 4, 5)
                Assert.Contains("-> Fehler!!!", journal)
                Assert.Contains("Ende Nicht zugeordnete Dokumente", journal)
                Assert.Empty(Directory.GetFiles(Scriptpfad()))
            Next
        Finally
            File.WriteAllText(datei, original)
        End Try
    End Sub
End Class
