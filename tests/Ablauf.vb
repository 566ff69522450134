Imports System.IO

''' <summary>
''' Runs the steps of one tab as a user does: Form1 as the program builds it, the range in the date
''' fields, the steps' check boxes and the tab's Start button. Scriptpath is emptied first.
''' </summary>
Module Ablauf
    Function Scriptpfad() As String
        Return New ColdAbgleich.Parameters().ScriptPath
    End Function

    Function Starte(ByVal register As String, ByVal ab As Date, ByVal bis As Date, ByVal ParamArray schritte As Integer()) As String
        For Each datei As String In Directory.GetFiles(Scriptpfad())
            File.Delete(datei)
        Next
        Using form As New ColdAbgleich.Form1
            form.Show()
            Dim tabs As TabControl = form.Controls.Find("TabControl1", True)(0)
            tabs.SelectedIndex = If(register = "zv", 0, 1)
            Element(form, register & "datumab").Value = ab
            Element(form, register & "datumbis").Value = bis
            For Each schritt As Integer In schritte
                Element(form, register & "chk" & schritt).Checked = True
            Next
            Element(form, If(register = "zv", "ZVStart", "HOST_Start")).PerformClick()
            Return Element(form, "Journal").Text
        End Using
    End Function

    Private Function Element(ByVal form As Form, ByVal name As String) As Object
        Return form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' The lines of the one script numbered nummer, without its header, footer, "Go" and blank lines.
    ''' </summary>
    Function Script(ByVal nummer As Integer, ByVal name As String) As String()
        Dim dateien As String() = Directory.GetFiles(Scriptpfad(), nummer & "_*_" & name & ".sql")
        Assert.Single(dateien)
        Return File.ReadAllLines(dateien(0)).Where(Function(z) Not z.StartsWith("/*") AndAlso z <> "Go" AndAlso z <> "").ToArray()
    End Function
End Module
