<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FensterTests
    <Fact>
    Public Sub Hauptfenster_oeffnet_mit_Parameters_xml_und_vier_Registern()
        Using form As New ColdAbgleich.Form1
            form.Show()
            Dim register As TabControl = form.Controls.Find("TabControl1", True)(0)
            Assert.Equal({"ZV-Belege", "HOST-Dokumente", "Banklagernd", "EDOKA"},
                         register.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
            Assert.Equal(Today.ToString("dd.MM.yyyy"), form.Controls.Find("zvdatumab", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Datei_Beenden_schliesst_das_Fenster()
        Using form As New ColdAbgleich.Form1
            form.Show()
            Dim menu As MenuStrip = form.Controls.Find("MenuStrip1", True)(0)
            CType(menu.Items("DateiToolStripMenuItem"), ToolStripMenuItem).DropDownItems("BeendenToolStripMenuItem").PerformClick()
            Assert.True(form.IsDisposed)
        End Using
    End Sub
End Class
