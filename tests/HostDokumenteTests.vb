Public Class HostDokumenteTests
    Private ReadOnly ab As New Date(2026, 1, 1)
    Private ReadOnly bis As New Date(2026, 1, 31)
    Private Const Insert As String = "insert into edoka_host.dbo.host_dokument_data (dokumentid, valuta, inrpar00_inhaber, inrpar00_zusteller) select dokumentid, valuta, inrpar00_inhaber, inrpar00_zusteller from [host_dokument_import] where "

    <Fact>
    Public Sub Fehlende_Dokumente_der_Valuta_ab_und_bis_eingeschlossen()
        Dim journal As String = Starte("host", ab, bis, 0, 1)
        Assert.Contains("-> Total Datensätze: 2", journal)
        Assert.Contains("-----> 2 Insert-Statements generiert", journal)
        Assert.Equal({Insert & "dokumentid='HF1'", Insert & "dokumentid='HF2'"}, Script(1, "HOST_Ins_Fehlende_Dokumente"))
    End Sub

    <Fact>
    Public Sub Ueberzaehlige_Dokumente()
        Dim journal As String = Starte("host", ab, bis, 0, 2)
        Assert.Contains("---> 2 Delete-Statements generiert", journal)
        Assert.Equal({"Delete from edoka_host.dbo.host_dokument_data where dokumentid='HU''2'",
                      "Delete from edoka_host.dbo.host_dokument_data where dokumentid='HU1'"}, Script(2, "HOST_Del_Ueberzaehlige_Dokumente"))
    End Sub

    <Fact>
    Public Sub Doppelte_Dokumente_geloescht_und_einmal_eingefuegt()
        Dim journal As String = Starte("host", ab, bis, 0, 3)
        Assert.Contains("---> Ende Generierung Delete-Statements", journal)
        Assert.Contains("-----> 2 Insert-Statements generiert", journal)
        Assert.Equal({"Delete from edoka_host.dbo.host_dokument_data where dokumentid='HD1'",
                      "Delete from edoka_host.dbo.host_dokument_data where dokumentid='HD2'"}, Script(3, "HOST_Del_Doppelte_Dokumente"))
        Assert.Equal({Insert & "dokumentid='HD1'", Insert & "dokumentid='HD2'"}, Script(4, "HOST_Ins_Einzelne_Dokumente"))
    End Sub

    <Fact>
    Public Sub Attributabgleich_NULL_gleich_leer_und_als_leer_geschrieben()
        Dim journal As String = Starte("host", ab, bis, 0, 4)
        Assert.Contains("---> Anzahl Update-Statements generiert: 2", journal)
        Assert.Equal({"Update edoka_host.dbo.host_dokument_data set inrpar00_zusteller='' where dokumentid ='HA2'",
                      "Update edoka_host.dbo.host_dokument_data set inrpar00_inhaber='P''2' where dokumentid ='HA3'"}, Script(5, "HOST_Attribut_Update"))
    End Sub

    <Fact>
    Public Sub Nicht_zugeordnete_Inhaber_und_Zusteller()
        Dim journal As String = Starte("host", ab, bis, 0, 5)
        Assert.Contains("---> Anzahl nicht zugeordnete Partner_Inhaber: 2", journal)
        Assert.Contains("---> Anzahl nicht zugeordnete Partner_Zusteller: 2", journal)
        Assert.Equal({"HA1, ", "HU1, P9"}, Script(6, "HOST_Nicht_zuget_Partner_Inhaber"))
        Assert.Equal({"HU'2, P7", "HU1, "}, Script(7, "HOST_Nicht_zuget_Partner_Zusteller"))
    End Sub
End Class
