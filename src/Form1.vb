''' <summary>
''' Windows form that runs a chosen sequence of checks against a SQL Server database and writes the
''' results as numbered script or list files. Each Start button disables both buttons, runs the
''' ticked steps in fixed order, and enables them again. A step first calls a stored procedure that
''' fills the shared DataSet ds, and ds2 for the attribute compare, and then, if ds.Tables(0) has
''' rows, calls a generator that reads those rows and writes a file under params.ScriptPath. Because
''' each fetch clears ds, a generator must run right after its own fetch. All file output uses file
''' number 1, so only one file can be open at a time. Progress and errors go to the Journal text box
''' and the ToolProgress bar, and the form runs none of the statements it writes.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Shared result holder for every step. Each fetch clears it and refills Tables(0), and the
    ''' click handlers read Tables(0).Rows.Count to decide whether to call the matching generator.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Second result holder, filled only by the attribute compare with the destination-side rows;
    ''' the update generators compare it row by row with ds.
    ''' </summary>
    Dim ds2 As New DataSet
    ''' <summary>
    ''' Provides the connection string used by every stored procedure call and the folder that all
    ''' output files are written to.
    ''' </summary>
    Dim params As New Parameters

#Region "Menü bzw. Toolbuttons"
    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub
#End Region

#Region "Journal einfügen"
    ''' <summary>
    ''' Appends one entry to the Journal text box. Entries containing "Start" or "Ende"
    ''' (case-sensitive substring) get the current time appended. An "Ende" entry without "---&gt;"
    ''' closes a top-level step and is followed by a line of asterisks and a blank line. For
    ''' example, "Ende Attributabgleich" gets a time and a separator, while "---&gt; Ende
    ''' Generierung Update-Statements" gets only the time.
    ''' </summary>
    Private Sub Insert_Journal(ByVal txt As String)
        ' A line break is added only before entries after the first, so the text never starts with
        ' an empty line.
        If Journal.Text <> "" Then Journal.Text = Journal.Text & vbCrLf
        If txt.IndexOf("Start") > -1 Then txt = txt & " : " & Now.ToString
        If txt.IndexOf("Ende") > -1 Then txt = txt & " : " & Now.ToString
        Journal.Text = Journal.Text & txt
        ' The separator is limited to top-level ends, so nested "--->" steps stay grouped inside
        ' their parent block.
        If txt.IndexOf("Ende") > -1 Then
            If txt.IndexOf("--->") < 0 Then
                Journal.Text = Journal.Text & vbCrLf
                Journal.Text = Journal.Text & "*******************"
                Journal.Text = Journal.Text & vbCrLf
                Journal.Text = Journal.Text & vbCrLf
            End If
        End If
        ' Lets the text box repaint between long synchronous queries. It also dispatches pending
        ' input; both Start buttons are disabled while a run is in progress.
        Application.DoEvents()
    End Sub
#End Region

#Region "Print Header/Footer"
    Private Sub Printheader(ByVal Filenumber As Integer, ByVal Text As String)
        Dim txt As String
        Dim l As Integer = 0

        txt = "/************************************************************************************/"
        ' The border length sets the width that every padded line is aligned to.
        l = Len(txt)
        PrintLine(1, txt)

        txt = "/* Coldabgleich: " & Text
        Do While Len(txt) < l - 2
            txt = txt & " "
        Loop
        txt = txt & "*/"
        PrintLine(1, txt)

        ' Long date and time formats follow the current culture, so this line's length varies; the
        ' padding loop absorbs the difference.
        txt = "/* " & Now.ToLongDateString & " / " & Now.ToLongTimeString
        Do While Len(txt) < l - 2
            txt = txt & " "
        Loop
        txt = txt & "*/"
        PrintLine(1, txt)

        txt = "/************************************************************************************/"
        PrintLine(1, txt)

    End Sub

    ''' <summary>
    ''' Writes the closing box to file number 1 with the same padding rule as the header, showing an
    ''' end marker and the long date only.
    ''' </summary>
    Private Sub Printfooter(ByVal Filenumber As Integer)
        Dim txt As String
        Dim l As Integer

        txt = "/************************************************************************************/"
        l = Len(txt)
        PrintLine(1, txt)

        txt = "/* End of File "
        Do While Len(txt) < l - 2
            txt = txt & " "
        Loop
        txt = txt & "*/"
        PrintLine(1, txt)

        txt = "/* " & Now.ToLongDateString
        Do While Len(txt) < l - 2
            txt = txt & " "
        Loop
        txt = txt & "*/"
        PrintLine(1, txt)

        txt = "/************************************************************************************/"
        PrintLine(1, txt)

    End Sub

    ''' <summary>
    ''' Turns a value into a string by concatenation and doubles every single quote, so the result
    ''' can sit between '…' in a generated statement. For example, d'x becomes d''x.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Dim txt As String = value & ""
        Return txt.Replace("'", "''")
    End Function
#End Region

#Region "ZV-Belege"
    ''' <summary>
    ''' Runs the ticked ZV steps in order 0 to 5. Unlike the HOST handler, it keeps the existing
    ''' journal text. Each step logs Start/Ende, fetches into ds, and calls its generator only when
    ''' Tables(0) has rows.
    ''' </summary>
    Private Sub ZVStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZVStart.Click
        ZVStart.Enabled = False
        HOST_Start.Enabled = False
        If zvchk0.Checked Then
            Insert_Journal("Start Vergleichstabellen generieren")
            ZV_Gen_Vergleichstabellen()
            Insert_Journal("Ende Vergleichstabellen generieren")
        End If
        ' The fetch adds Datatable1 before Fill, so Tables(0) exists even when the stored
        ' procedure failed, and this check then reads zero rows.
        If zvchk1.Checked Then
            Insert_Journal("Start fehlende Dokumente in EDOKA_ZV")
            ZV_Fehlende_Dokumente_In_EDOKA_ZV()
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Insert-Statements")
                ZV_Gen_Insert_Fehlende_Dokumente()
                Insert_Journal("---> Ende Generierung Insert-Statements")
            End If
            Insert_Journal("Ende Fehlende Dokumente in EDOKA_ZV")
        End If
        If zvchk2.Checked Then
            Insert_Journal("Start Überzählige Dokumente in EDOKA_ZV")
            ZV_Ueberzaehlige_Dokumente_In_EDOKA_ZV()
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Delete-Statements")
                ZV_Gen_Del_Statements()
                Insert_Journal("---> Ende Generierung Delete-Statements")
            End If
            Insert_Journal("Ende überzählige Dokumente in EDOKA_ZV")
        End If
        ' Duplicate handling writes two files in sequence. The delete generator reads the fnkt 1
        ' rows now in ds, and the insert generator then reloads ds with fnkt 2, so these two calls
        ' must stay in this order.
        If zvchk3.Checked Then
            Insert_Journal("Start doppelte Dokumente in EDOKA_ZV")
            ZV_Doppelte_Dokumente_In_EDOKA_ZV()
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Delete-Statements")
                ZV_Doppelte_Gen_Del_Statements()
                Insert_Journal("---> Ende Generierung Delete-Statements")
                Insert_Journal("---> Start Generierung Insert-Statements")
                ZV_Doppelte_Gen_Ins_Statements()
                Insert_Journal("---> Ende Generierung Insert-Statements")
            End If
            Insert_Journal("Ende doppelte Dokumente in EDOKA_ZV")
        End If

        ' Places the caret at the end of the journal text.
        Journal.SelectionStart = Journal.Text.Length

        If zvchk4.Checked Then
            Insert_Journal("Start Attribut-Abgleich")
            ZV_Attribut_Abgleich()
            ' After the attribute compare, ds holds the source rows (fnkt 2) and ds2 the
            ' destination rows (fnkt 3).
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Update-Statements")
                ZV_Gen_Attribut_Update()
                Insert_Journal("---> Ende Generierung Update-Statements")
            End If
            Insert_Journal("Ende Attributabgleich")
        End If

        If zvchk5.Checked Then
            Insert_Journal("Start Nicht zugeordnete Dokumente")
            ZV_Nicht_Zugeordnete_Dokumente()
            Insert_Journal("Ende Nicht zugeordnete Dokumente")
        End If
        ' Buttons are enabled again once every ticked step has returned; errors inside the steps
        ' are caught and logged there.
        ZVStart.Enabled = True
        HOST_Start.Enabled = True

    End Sub
    Private Sub ZV_Gen_Vergleichstabellen()
        ds.Tables.Clear()

        Dim conn As New SqlClient.SqlConnection
        ' The adapter is created with empty select text; cmd is assigned as its SelectCommand once
        ' the connection is open.
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand

        cmd.CommandText = "zv_gen_compare_tables"
        cmd.Parameters.Add("@von", SqlDbType.DateTime, 8)
        cmd.Parameters.Add("@bis", SqlDbType.DateTime, 8)
        cmd.Parameters.Item(0).Value = zvdatumab.Text & " 00:00:00"
        cmd.Parameters.Item(1).Value = zvdatumbis.Text & " 00:00:00"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        ' CommandTimeout is in seconds: 500000 s is about 5.8 days, so long-running procedures are
        ' in practice not cut off.
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            ' Fill keeps an already opened connection open, so the explicit Close in Finally is
            ' what ends it.
            da.Fill(ds, "Datatable1")

        Catch ex As System.Exception
            ' Errors are logged, not rethrown, so the click handler continues with its next ticked
            ' step.
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fetches the documents missing in EDOKA_ZV into ds.Tables(0); the row count decides whether
    ''' insert statements are generated.
    ''' </summary>
    Private Sub ZV_Fehlende_Dokumente_In_EDOKA_ZV()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Fehlende_Dokumente_EDOKA_ZV"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            ' Logged from Finally, so a count appears even after an error. Datatable1 is added
            ' before Fill, so after an error ds.Tables(0) is there and empty.
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces ds with the output of ZV_Script_Insert_Fehlende_Dokumente, whose first column holds
    ''' one ready-made insert statement per row, and then writes those rows to the 1_ script.
    ''' </summary>
    Private Sub ZV_Gen_Insert_Fehlende_Dokumente()
        Insert_Journal("-----> Start Insert-Statements generieren")
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Script_Insert_Fehlende_Dokumente"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-----> Fehler!!!" & ex.Message)
        Finally
            ' Logged in Finally, so a count appears even after a failed call; Datatable1 was added
            ' beforehand, so Tables(0) exists.
            Insert_Journal("-----> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

        Insert_Journal("-----> Ende Insert-Statements generieren")

        Insert_Journal("-----> Start Scriptdatei erstellen")
        ZV_Script_Insert_Statements()
        Insert_Journal("-----> Ende Scriptdatei erstellen")
    End Sub
    ''' <summary>
    ''' Writes each row's first column to a new file
    ''' "1_&lt;yyyyMMdd_HHmmss&gt;_ZV_Ins_Fehlende_Dokumente.sql", replacing [tmp_zv] with
    ''' [zvbelege_import]. Each statement is followed by Go and a blank line, so it runs as its own
    ''' batch in tools that treat Go as a batch separator. OpenMode.Output creates the file or
    ''' overwrites an existing one with the same name.
    ''' </summary>
    Private Sub ZV_Script_Insert_Statements()
        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ' Maximum equals the row count, and the loop adds one per row, so the bar ends exactly
            ' full.
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "1_" & Format(Now, "yyyyMMdd_HHmmss") & "_ZV_Ins_Fehlende_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Insert fehlende Dokumente in EDOKA_ZV")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                ToolProgress.Value = ToolProgress.Value + 1
                ' Lets the progress bar repaint during long loops; both Start buttons stay
                ' disabled meanwhile.
                Application.DoEvents()
                txt = ds.Tables(0).Rows(rc)(0)
                txt = txt.Replace("[tmp_zv]", "[zvbelege_import]")
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            Insert_Journal("-----> " & ds.Tables(0).Rows.Count & " Insert-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("-----> Fehler!!!" & ex.Message)
            ' Closing file number 1 here frees it for the next generator, which opens the same
            ' number.
            FileClose(1)
        End Try


    End Sub

    ''' <summary>
    ''' Fetches the documents that exist in EDOKA_ZV but not in the compare source into
    ''' ds.Tables(0).
    ''' </summary>
    Private Sub ZV_Ueberzaehlige_Dokumente_In_EDOKA_ZV()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Ueberzaehlige_Dokumente_EDOKA_ZV"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Writes one delete per surplus row to
    ''' "2_&lt;timestamp&gt;_ZV_Del_Ueberzaehlige_Dokumente.sql", keyed by nrdot00, nrauf00 and
    ''' nrdoc00.
    ''' </summary>
    Private Sub ZV_Gen_Del_Statements()
        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "2_" & Format(Now, "yyyyMMdd_HHmmss") & "_ZV_Del_Ueberzaehlige_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Delete überzählige Dokumente in EDOKA_ZV")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                ' nrauf00 and nrdoc00 are trimmed before quoting, while nrdot00 is used as
                ' returned. Example: nrdot00 A, nrauf00 "12 ", nrdoc00 7 gives … where nrdot00='A'
                ' and nrauf00='12'  and nrdoc00='7'.
                txt = "Delete from edoka_zv.dbo.zvbelege_data where nrdot00='" & SqlText(ds.Tables(0).Rows(rc)("nrdot00")) & "' "
                txt &= " and nrauf00='" & SqlText(Trim(ds.Tables(0).Rows(rc)("nrauf00"))) & "' "
                txt &= " and nrdoc00='" & SqlText(Trim(ds.Tables(0).Rows(rc)("nrdoc00"))) & "'"
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            Insert_Journal("---> " & ds.Tables(0).Rows.Count & " Delete-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub

    Private Sub ZV_Doppelte_Dokumente_In_EDOKA_ZV()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Doppelte_Dokumente_EDOKA_ZV"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int, 4)
        cmd.Parameters.Item(0).Value = 1
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Writes deletes for rows 0, 2, 4 and so on to the 3_ file, using the same three-key condition
    ''' as the surplus deletes. For example, 6 rows produce deletes from rows 0, 2 and 4.
    ''' </summary>
    Private Sub ZV_Doppelte_Gen_Del_Statements()
        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ' Half the rows, rounded up, because the loop below steps by two.
            ToolProgress.Maximum = (ds.Tables(0).Rows.Count + 1) \ 2

            Filename = params.ScriptPath & "\" & "3_" & Format(Now, "yyyyMMdd_HHmmss") & "_ZV_Del_Doppelte_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Delete Doppelte Dokumente in EDOKA_ZV")
            ' Step 2 visits only even row indexes, so row 1 of each pair is not written.
            For rc = 0 To ds.Tables(0).Rows.Count - 1 Step 2
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                txt = "Delete from edoka_zv.dbo.zvbelege_data where nrdot00='" & SqlText(ds.Tables(0).Rows(rc)("nrdot00")) & "' "
                txt &= " and nrauf00='" & SqlText(Trim(ds.Tables(0).Rows(rc)("nrauf00"))) & "' "
                txt &= " and nrdoc00='" & SqlText(Trim(ds.Tables(0).Rows(rc)("nrdoc00"))) & "'"
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            ' / yields a Double, so 6 rows log 3 and 5 rows log 2.5.
            Insert_Journal("---> " & ds.Tables(0).Rows.Count / 2 & " Delete-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub
    ''' <summary>
    ''' Reloads ds with the fnkt 2 rows and writes the first column of rows 0, 2, 4 and so on to the
    ''' 4_ file, replacing [tmp_zv_doppelte] with [zvbelege_import]. It must run after the delete
    ''' generator, because the reload discards the fnkt 1 rows that generator reads.
    ''' </summary>
    Private Sub ZV_Doppelte_Gen_Ins_Statements()
        ds.Tables.Clear()
        ZV_Doppelte_Get_Insert_Statements()

        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ' Half the rows, rounded up, to match the step-2 loop; for example, 5 rows give a
            ' maximum of 3.
            ToolProgress.Maximum = (ds.Tables(0).Rows.Count + 1) \ 2

            Filename = params.ScriptPath & "\" & "4_" & Format(Now, "yyyyMMdd_HHmmss") & "_ZV_Ins_Einzelne_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Insert einzlne Dokumente (Dopplte entfernt) in EDOKA_ZV")
            For rc = 0 To ds.Tables(0).Rows.Count - 1 Step 2
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                txt = ds.Tables(0).Rows(rc)(0)
                txt = txt.Replace("[tmp_zv_doppelte]", "[zvbelege_import]")
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            Insert_Journal("-----> " & ds.Tables(0).Rows.Count / 2 & " Insert-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("-----> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub

    Private Sub ZV_Doppelte_Get_Insert_Statements()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Doppelte_Dokumente_EDOKA_ZV"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int, 4)
        cmd.Parameters.Item(0).Value = 2
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("---> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count / 2)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the three procedure calls in fixed order. fnkt 1 fills ds, fnkt 2 then clears ds and
    ''' fills it with the source rows, and fnkt 3 fills ds2 with the destination rows. Only the last
    ''' two results are kept.
    ''' </summary>
    Private Sub ZV_Attribut_Abgleich()
        ds.Tables.Clear()
        ds2.Tables.Clear()

        ZV_Attribut_Abgleich_DoAbgleich()
        ZV_Attribut_Abgleich_Get_Table1()
        ZV_Attribut_Abgleich_Get_Table2()

    End Sub

    Private Sub ZV_Attribut_Abgleich_DoAbgleich()

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Attributvergleich"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 1
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    Private Sub ZV_Attribut_Abgleich_Get_Table1()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "zv_Attributvergleich"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 2
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    Private Sub ZV_Attribut_Abgleich_Get_Table2()
        ds2.Tables.Clear()
        ds2.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_Attributvergleich"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 3
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds2, "Datatable1")
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds2.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Compares ds (source) and ds2 (destination) row by row, then column by column from index 1.
    ''' For each differing cell it writes an update that sets the source value on the zvbelege_data
    ''' row with the same three keys. Both result sets must have the same row order and column
    ''' layout, because rows and columns are matched by position. Example: keys A/12/7, column x has
    ''' p in ds and q in ds2, giving Update … set x='p' where nrdot00='A' … .
    ''' </summary>
    Private Sub ZV_Gen_Attribut_Update()
        Dim rc As DataRow
        Dim rc2 As DataRow
        Dim Filename As String
        Dim rc_column As Integer
        Dim rc_row As Integer
        Dim Sql As String
        Dim gen_count As Integer = 0

        ' Runs before the file is opened, so unequal row counts produce no 5_ file.
        If ds.Tables(0).Rows.Count <> ds2.Tables(0).Rows.Count Then
            Insert_Journal("---> Fehler!!! Anzahl Datensätze Source/Dest nicht identisch)")
            Exit Sub
        End If

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "5_" & Format(Now, "yyyyMMdd_HHmmss") & "_ZV_Attribut_Update.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc_row = 0
            rc_column = 0
            Printheader(1, "Update Attribute in EDOKA_ZV ")

            gen_count = 0
            For rc_row = 0 To ds.Tables(0).Rows.Count - 1
                rc = ds.Tables(0).Rows(rc_row)
                rc2 = ds2.Tables(0).Rows(rc_row)
                ' Rows are paired by index, so the first key mismatch stops the run: the file is
                ' closed with what has been written so far and without a footer.
                If (rc("nrdoc00") <> rc2("nrdoc00")) Or (rc("nrdot00") <> rc2("nrdot00")) Or (rc("nrauf00") <> rc2("nrauf00")) Then
                    Insert_Journal("---> Fehler!!! Daten Source/Dest nicht synchron: " & rc("nrdot00") & "/" & rc("nrauf00") & "/" & rc("nrdoc00"))
                    FileClose(1)
                    Exit Sub
                End If

                ' Column 0 is skipped; the key columns are compared here like any other column.
                For rc_column = 1 To ds.Tables(0).Columns.Count - 1
                    ' NULL counts as "", as in the HOST compare.
                    If rc(rc_column) Is System.DBNull.Value Then rc(rc_column) = ""
                    If rc2(rc_column) Is System.DBNull.Value Then rc2(rc_column) = ""
                    ' Converting NULL to "" on both sides means a NULL on one side and an empty
                    ' string on the other count as equal, and no update is written.
                    If rc(rc_column) <> rc2(rc_column) Then
                        ' The column name is inserted unquoted from the result set, and the value
                        ' is always written as a quoted string literal, whatever the column type.
                        Sql = "Update edoka_zv.dbo.zvbelege_data set " & ds.Tables(0).Columns(rc_column).ColumnName & "='" & SqlText(rc(rc_column)) & "'"
                        Sql = Sql & " where nrdot00='" & SqlText(ds.Tables(0).Rows(rc_row)("nrdot00")) & "' "
                        Sql = Sql & " and nrauf00='" & SqlText(Trim(ds.Tables(0).Rows(rc_row)("nrauf00"))) & "' "
                        Sql = Sql & " and nrdoc00='" & SqlText(Trim(ds.Tables(0).Rows(rc_row)("nrdoc00"))) & "'"
                        PrintLine(1, Sql)
                        gen_count = gen_count + 1
                    End If
                Next
                Application.DoEvents()

                ' Go and a blank line follow every row, including rows with no differences, so all
                ' updates for one row share a single batch.
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            ' gen_count counts single update statements, not rows.
            Insert_Journal("---> Anzahl Update-Statements generiert: " & Trim(Str(gen_count)))

            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub
    ''' <summary>
    ''' ZV has one check here, for unassigned partner numbers; the list is written only when the
    ''' fetch returned rows.
    ''' </summary>
    Private Sub ZV_Nicht_Zugeordnete_Dokumente()
        Insert_Journal("---> Start Prüfung nicht zugeordnete Partner_Inhaber")
        ZV_Nicht_Zugeordnete_Partner()
        ' Tables(0) exists even after an error, because the fetch adds Datatable1 before Fill.
        If ds.Tables(0).Rows.Count > 0 Then
            Insert_Journal("---> Start Generierung Nicht zugeordnete Partner")
            ZV_Print_Nicht_Zugeordnete_Partner()
            Insert_Journal("---> Ende Generierung Nicht zugeordnete Partner")
        End If
        Insert_Journal("---> Ende Prüfung nicht zugeordnete Partner")

    End Sub

    Private Sub ZV_Nicht_Zugeordnete_Partner()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "ZV_nicht_zugeordnete_dokumente"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 1
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
            Insert_Journal("---> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes a plain comma-separated list (nrdot00, nrauf00, nrdoc00, nrpar00) per row to the 6_
    ''' file. It contains no statements and no Go lines, despite the .sql extension.
    ''' </summary>
    Private Sub ZV_Print_Nicht_Zugeordnete_Partner()

        Dim Filename As String
        Dim rc As Integer

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "6_" & Format(Now, "yyyyMMdd_HHmmss") & "_ZV_Nicht_zuget_Partner_Inhaber.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "EDOKA_ZV nicht zugeordnete Partnernr (nrpar00) ")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                PrintLine(1, ds.Tables(0).Rows(rc)("nrdot00") & ", " & ds.Tables(0).Rows(rc)("nrauf00") & ", " & ds.Tables(0).Rows(rc)("nrdoc00") & ", " & ds.Tables(0).Rows(rc)("nrpar00"))
            Next
            ' Trim converts the integer count to text here.
            Insert_Journal("---> Anzahl nicht zugeordnete Partner_Inhaber: " & Trim(ds.Tables(0).Rows.Count))
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try
    End Sub

#End Region

#Region "Host-Dokumente"
    ''' <summary>
    ''' Runs the ticked HOST steps in order 0 to 5, after clearing the journal. It uses the same
    ''' fetch-then-generate pattern and the same shared ds as the ZV handler.
    ''' </summary>
    Private Sub HOST_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HOST_Start.Click
        ZVStart.Enabled = False
        HOST_Start.Enabled = False
        Journal.Text = ""
        If hostchk0.Checked Then
            Insert_Journal("Start Vergleichstabellen generieren")
            host_Gen_Vergleichstabellen()
            Insert_Journal("Ende Vergleichstabellen generieren")
        End If
        If hostchk1.Checked Then
            Insert_Journal("Start fehlende Dokumente in EDOKA_HOST")
            HOST_Fehlende_Dokumente_In_EDOKA_HOST()
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Insert-Statements")
                HOST_Gen_Insert_Fehlende_Dokumente()
                Insert_Journal("---> Ende Generierung Insert-Statements")
            End If
            Insert_Journal("Ende Fehlende Dokumente in EDOKA_HOST")
        End If
        ' Places the caret at the end of the journal after each group of steps.
        Journal.SelectionStart = Journal.Text.Length

        If hostchk2.Checked Then
            Insert_Journal("Start Überzählige Dokumente in EDOKA_HOST")
            HOST_Ueberzaehlige_Dokumente_In_EDOKA_HOST()
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Delete-Statements")
                HOST_Gen_Del_Statements()
                Insert_Journal("---> Ende Generierung Delete-Statements")
            End If
            Insert_Journal("Ende überzählige Dokumente in EDOKA_HOST")
        End If
        Journal.SelectionStart = Journal.Text.Length

        If hostchk3.Checked Then
            Insert_Journal("Start doppelte Dokumente in EDOKA_HOST")
            HOST_Doppelte_Dokumente_In_EDOKA_HOST()
            ' The delete generator reads the fnkt 1 rows, and the insert generator then reloads ds
            ' with fnkt 2, so this order must be kept.
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Delete-Statements")
                HOST_Doppelte_Gen_Del_Statements()
                Insert_Journal("---> Ende Generierung Delete-Statements")
                Insert_Journal("---> Start Generierung Insert-Statements")
                HOST_Doppelte_Gen_Ins_Statements()
                Insert_Journal("---> Ende Generierung Insert-Statements")
            End If
            Insert_Journal("Ende doppelte Dokumente in EDOKA_HOST")
        End If
        Journal.SelectionStart = Journal.Text.Length

        If hostchk4.Checked Then
            Insert_Journal("Start Attribut-Abgleich")
            HOST_Attribut_Abgleich()
            If ds.Tables(0).Rows.Count > 0 Then
                Insert_Journal("---> Start Generierung Update-Statements")
                HOST_Gen_Attribut_Update()
                Insert_Journal("---> Ende Generierung Update-Statements")
            End If
            Insert_Journal("Ende Attributabgleich")
        End If
        Journal.SelectionStart = Journal.Text.Length

        If hostchk5.Checked Then
            Insert_Journal("Start Nicht zugeordnete Dokumente")
            HOST_Nicht_Zugeordnete_Dokumente()
            Insert_Journal("Ende Nicht zugeordnete Dokumente")
        End If
        ZVStart.Enabled = True
        HOST_Start.Enabled = True

    End Sub

    Private Sub host_Gen_Vergleichstabellen()
        ds.Tables.Clear()

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        Dim datum As String

        cmd.CommandText = "host_gen_compare_tables"
        ' VarChar length 8 fits the yyyyMMdd form built below exactly.
        cmd.Parameters.Add("@von", SqlDbType.VarChar, 8)
        cmd.Parameters.Add("@bis", SqlDbType.VarChar, 8)

        datum = hostdatumab.Text
        ' Text shorter than ten characters makes Substring throw here, which is outside the Try
        ' block.
        datum = datum.Substring(6, 4) & datum.Substring(3, 2) & datum.Substring(0, 2)
        cmd.Parameters.Item(0).Value = datum

        datum = hostdatumbis.Text
        datum = datum.Substring(6, 4) & datum.Substring(3, 2) & datum.Substring(0, 2)
        cmd.Parameters.Item(1).Value = datum

        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")

        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fetches the documents missing in EDOKA_HOST into ds.Tables(0); a count is logged in Finally,
    ''' even after an error.
    ''' </summary>
    Private Sub HOST_Fehlende_Dokumente_In_EDOKA_HOST()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Fehlende_Dokumente_EDOKA_HOST"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Replaces ds with the output of HOST_Script_Insert_Fehlende_Dokumente, one insert statement
    ''' per row in the first column, and then writes them to the HOST 1_ script.
    ''' </summary>
    Private Sub HOST_Gen_Insert_Fehlende_Dokumente()
        Insert_Journal("-----> Start Insert-Statements generieren")
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Script_Insert_Fehlende_Dokumente"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-----> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("-----> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
        Insert_Journal("-----> Ende Insert-Statements generieren")

        Insert_Journal("-----> Start Scriptdatei erstellen")
        Host_Script_Insert_Statements()
        Insert_Journal("-----> Ende Scriptdatei erstellen")
    End Sub
    ''' <summary>
    ''' Writes the first column of each row to
    ''' "1_&lt;timestamp&gt;_HOST_Ins_Fehlende_Dokumente.sql", replacing [tmp_host] with
    ''' [host_dokument_import] and following each statement with Go.
    ''' </summary>
    Private Sub Host_Script_Insert_Statements()
        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            ' The ZV and HOST files share the 1_ prefix and differ by their suffix, so both can
            ' exist in the same folder.
            Filename = params.ScriptPath & "\" & "1_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Ins_Fehlende_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Insert fehlende Dokumente in EDOKA_HOST")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                txt = ds.Tables(0).Rows(rc)(0)
                txt = txt.Replace("[tmp_host]", "[host_dokument_import]")
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            Insert_Journal("-----> " & ds.Tables(0).Rows.Count & " Insert-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("-----> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try


    End Sub

    ''' <summary>
    ''' Fetches the documents present in EDOKA_HOST but not in the compare source into ds.Tables(0).
    ''' </summary>
    Private Sub HOST_Ueberzaehlige_Dokumente_In_EDOKA_HOST()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Ueberzaehlige_Dokumente_EDOKA_HOST"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Writes one delete per row to the 2_ file, keyed only by Dokumentid.
    ''' </summary>
    Private Sub HOST_Gen_Del_Statements()
        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "2_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Del_Ueberzaehlige_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Delete überzählige Dokumente in EDOKA_HOST")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                ' DataRow lookup by name ignores case when there is no exact match, so
                ' "Dokumentid" finds a column returned as dokumentid.
                txt = "Delete from edoka_host.dbo.host_dokument_data where dokumentid='" & SqlText(ds.Tables(0).Rows(rc)("Dokumentid")) & "'"
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            Insert_Journal("---> " & ds.Tables(0).Rows.Count & " Delete-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub

    Private Sub HOST_Doppelte_Dokumente_In_EDOKA_HOST()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")
        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Doppelte_Dokumente_EDOKA_HOST"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int, 4)
        cmd.Parameters.Item(0).Value = 1
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Writes a delete for every row, not every second row, to the 3_ file. A delete by dokumentid
    ''' matches all rows carrying that id, and the 4_ insert script is written right after this one.
    ''' </summary>
    Private Sub HOST_Doppelte_Gen_Del_Statements()
        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "3_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Del_Doppelte_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Delete Doppelte Dokumente in EDOKA_HOST")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                txt = "Delete from edoka_host.dbo.host_dokument_data where dokumentid='" & SqlText(ds.Tables(0).Rows(rc)("Dokumentid")) & "'"
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            Insert_Journal("---> " & ds.Tables(0).Rows.Count & " Delete-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub
    ''' <summary>
    ''' Reloads ds with the fnkt 2 rows and writes rows 0, 2, 4 and so on to the 4_ file, replacing
    ''' [tmp_host_doppelte] with [host_dokument_import].
    ''' </summary>
    Private Sub HOST_Doppelte_Gen_Ins_Statements()
        ds.Tables.Clear()
        HOST_Doppelte_Get_Insert_Statements()

        Dim Filename As String
        Dim rc As Integer
        Dim txt As String

        Try
            ToolProgress.Value = 0
            ' Maximum is the full row count while the loop takes every second row, so the bar
            ' stops at about half.
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "4_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Ins_Einzelne_Dokumente.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "Insert einzlne Dokumente (Dopplte entfernt) in EDOKA_HOST")
            For rc = 0 To ds.Tables(0).Rows.Count - 1 Step 2
                ToolProgress.Value = ToolProgress.Value + 1
                Application.DoEvents()
                txt = ds.Tables(0).Rows(rc)(0)
                txt = txt.Replace("[tmp_host_doppelte]", "[host_dokument_import]")
                PrintLine(1, txt)
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)
            ' / yields a Double; 4 rows log 2 and 3 rows log 1.5.
            Insert_Journal("-----> " & ds.Tables(0).Rows.Count / 2 & " Insert-Statements generiert")

        Catch ex As System.Exception
            Insert_Journal("-----> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try


    End Sub

    Private Sub HOST_Doppelte_Get_Insert_Statements()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Doppelte_Dokumente_EDOKA_HOST"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int, 4)
        cmd.Parameters.Item(0).Value = 2
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
        Finally
            Insert_Journal("---> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count / 2)))
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same three-call order as the ZV compare. fnkt 1's result in ds is replaced by the source
    ''' rows (fnkt 2), and ds2 receives the destination rows (fnkt 3).
    ''' </summary>
    Private Sub HOST_Attribut_Abgleich()
        ds.Tables.Clear()
        ds2.Tables.Clear()
        HOST_Attribut_Abgleich_DoAbgleich()
        HOST_Attribut_Abgleich_Get_Table1()
        HOST_Attribut_Abgleich_Get_Table2()

    End Sub

    Private Sub HOST_Attribut_Abgleich_DoAbgleich()

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Attributvergleich"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 1
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    Private Sub HOST_Attribut_Abgleich_Get_Table1()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Attributvergleich"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 2
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    Private Sub HOST_Attribut_Abgleich_Get_Table2()
        ds2.Tables.Clear()
        ds2.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_Attributvergleich"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 3
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds2, "Datatable1")
            Insert_Journal("-> Total Datensätze: " & Trim(Str(ds2.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("-> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same positional row-and-column compare as the ZV version, keyed only by Dokumentid. Each
    ''' differing cell from column 1 onward becomes an update on host_dokument_data that sets the
    ''' source value.
    ''' </summary>
    Private Sub HOST_Gen_Attribut_Update()
        Dim rc As DataRow
        Dim rc2 As DataRow
        Dim Filename As String
        Dim rc_column As Integer
        Dim rc_row As Integer
        Dim Sql As String
        Dim gen_count As Integer = 0

        ' Unequal row counts end the step before any file is opened.
        If ds.Tables(0).Rows.Count <> ds2.Tables(0).Rows.Count Then
            Insert_Journal("---> Fehler!!! Anzahl Datensätze Source/Dest nicht identisch)")
            Exit Sub
        End If

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "5_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Attribut_Update.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc_row = 0
            rc_column = 0
            Printheader(1, "Update Attribute in EDOKA_HOST ")

            gen_count = 0
            For rc_row = 0 To ds.Tables(0).Rows.Count - 1
                rc = ds.Tables(0).Rows(rc_row)
                rc2 = ds2.Tables(0).Rows(rc_row)
                ' The first Dokumentid mismatch closes the partial file without a footer and ends
                ' the step.
                If rc("Dokumentid") <> rc2("Dokumentid") Then
                    Insert_Journal("---> Fehler!!! Daten Source/Dest nicht synchron: " & rc("dokumentid"))
                    FileClose(1)
                    Exit Sub
                End If

                For rc_column = 1 To ds.Tables(0).Columns.Count - 1

                    ' NULL on either side becomes "", so NULL and empty string compare as equal.
                    If rc(rc_column) Is System.DBNull.Value Then rc(rc_column) = ""
                    If rc2(rc_column) Is System.DBNull.Value Then rc2(rc_column) = ""

                    If rc(rc_column) <> rc2(rc_column) Then
                        Sql = "Update edoka_host.dbo.host_dokument_data set " & ds.Tables(0).Columns(rc_column).ColumnName & "='" & SqlText(rc(rc_column)) & "'"
                        Sql = Sql & " where dokumentid ='" & SqlText(ds.Tables(0).Rows(rc_row)("Dokumentid")) & "'"
                        PrintLine(1, Sql)
                        gen_count = gen_count + 1
                    End If
                Next
                Application.DoEvents()

                ' One Go per row groups that row's updates into a single batch.
                PrintLine(1, "Go")
                PrintLine(1, "")
            Next
            Insert_Journal("---> Anzahl Update-Statements generiert: " & Trim(Str(gen_count)))

            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try

    End Sub
    ''' <summary>
    ''' Runs two checks in sequence on the shared ds: owner partners (fnkt 1, 6_ file), then
    ''' delivery partners (fnkt 2, 7_ file). The second fetch overwrites the first result, so each
    ''' list must be written before the next fetch.
    ''' </summary>
    Private Sub HOST_Nicht_Zugeordnete_Dokumente()
        Insert_Journal("---> Start Prüfung nicht zugeordnete Partner_Inhaber")
        HOST_Nicht_Zugeordnete_Partner_Inhaber()
        If ds.Tables(0).Rows.Count > 0 Then
            Insert_Journal("---> Start Generierung Nicht zugeordnete Partner_Inhaber")
            HOST_Print_Nicht_Zugeordnete_Partner_Inhaber()
            Insert_Journal("---> Ende Generierung Nicht zugeordnete Partner_Inhaber")
        End If
        Insert_Journal("---> Ende Prüfung nicht zugeordnete Partner_Inhaber")

        Insert_Journal("---> Start Prüfung nicht zugeordnete Partner_Zusteller")
        HOST_Nicht_Zugeordnete_Partner_Zusteller()
        If ds.Tables(0).Rows.Count > 0 Then
            Insert_Journal("---> Start Generierung Nicht zugeordnete Partner_Zusteller")
            HOST_Print_Nicht_Zugeordnete_Partner_Zusteller()
            Insert_Journal("---> Ende Generierung Nicht zugeordnete Partner_Zusteller")
        End If
        Insert_Journal("---> Ende Prüfung nicht zugeordnete Partner_Zusteller")
    End Sub

    Private Sub HOST_Nicht_Zugeordnete_Partner_Inhaber()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_nicht_zugeordnete_dokumente"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 1
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
            Insert_Journal("---> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes "dokumentid, inrpar00_inhaber" per row to the 6_ file as a plain list without Go
    ''' lines.
    ''' </summary>
    Private Sub HOST_Print_Nicht_Zugeordnete_Partner_Inhaber()

        Dim Filename As String
        Dim rc As Integer

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "6_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Nicht_zuget_Partner_Inhaber.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "EDOKA_HOST nicht zugeordnete Partnernr_Inhaber (Inrpar00_Inhaber) ")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                PrintLine(1, ds.Tables(0).Rows(rc)("dokumentid") & ", " & ds.Tables(0).Rows(rc)("inrpar00_inhaber"))
            Next
            Insert_Journal("---> Anzahl nicht zugeordnete Partner_Inhaber: " & Trim(ds.Tables(0).Rows.Count))
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try
    End Sub

    Private Sub HOST_Nicht_Zugeordnete_Partner_Zusteller()
        ds.Tables.Clear()
        ds.Tables.Add("Datatable1")

        Dim conn As New SqlClient.SqlConnection
        Dim da As New SqlClient.SqlDataAdapter("", conn)
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "HOST_nicht_zugeordnete_dokumente"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn
        cmd.Parameters.Add("@fnkt", SqlDbType.Int)
        cmd.Parameters.Item(0).Value = 2
        cmd.CommandTimeout = 500000

        Try
            conn.ConnectionString = params.ConnectionStringColdabgleich
            conn.Open()
            da.SelectCommand = cmd

            da.Fill(ds, "Datatable1")
            Insert_Journal("---> Total Datensätze: " & Trim(Str(ds.Tables(0).Rows.Count)))
        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
        Finally
            conn.Close()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes "dokumentid, inrpar00_zusteller" per row to the 7_ file, using the same layout as the
    ''' owner list.
    ''' </summary>
    Private Sub HOST_Print_Nicht_Zugeordnete_Partner_Zusteller()

        Dim Filename As String
        Dim rc As Integer

        Try
            ToolProgress.Value = 0
            ToolProgress.Maximum = ds.Tables(0).Rows.Count

            Filename = params.ScriptPath & "\" & "7_" & Format(Now, "yyyyMMdd_HHmmss") & "_HOST_Nicht_zuget_Partner_Zusteller.sql"
            FileOpen(1, Filename, OpenMode.Output)
            rc = 0
            Printheader(1, "EDOKA_HOST nicht zugeordnete Partnernr_Zusteller (Inrpar00_Zusteller) ")
            For rc = 0 To ds.Tables(0).Rows.Count - 1
                PrintLine(1, ds.Tables(0).Rows(rc)("dokumentid") & ", " & ds.Tables(0).Rows(rc)("inrpar00_zusteller"))
            Next
            Insert_Journal("---> Anzahl nicht zugeordnete Partner_Zusteller: " & Trim(ds.Tables(0).Rows.Count))
            Printfooter(1)
            FileClose(1)
            Insert_Journal("---> Filename: " & Filename)

        Catch ex As System.Exception
            Insert_Journal("---> Fehler!!!" & ex.Message)
            FileClose(1)
        End Try
    End Sub


#End Region

End Class
