' Runs a List & Label reminder job from the command line and then closes the form. Form1_Load
' reads a data-file path and a one-letter command, then hands off to PrintRappel1. For E and P,
' PrintRappel1 loops over numbered XML files. It rebuilds each file's detail table with decimal
' amount columns and links it to the client table. Each batch is then printed from a temporary
' copy of the layout, to PDF (E) or to preview files (P). P merges the preview files into one
' preview window. D opens the layout designer on a single file. Temporary files are deleted
' afterwards.
Imports combit.ListLabel16
Imports System.Xml




Public Class Form1

    ''' <summary>
    ''' Path from the first command-line argument. For E and P it also carries the batch count, e.g.
    ''' "C:\Temp\Rappel_3.xml" means files _1 to _3 in the same folder.
    ''' </summary>
    Dim strParametres As String = ""
    ''' <summary>
    ''' Second character of the second argument, e.g. "/E" gives "E". Only "E", "D" and "P" are
    ''' handled; any other value does nothing and the form closes.
    ''' </summary>
    Dim strCommande As String = ""


    
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Keeps the window above others while List & Label dialogs and previews are shown. TopMost
        ' is reset at the end of PrintRappel1.
        Me.TopMost = True

        ' Two arguments are expected: the data path and the command switch.
        If My.Application.CommandLineArgs.Count < 2 Then
            MsgBox("Paramètres insuffisant!")
            Me.Close()
        End If

        Try
            strParametres = My.Application.CommandLineArgs.Item(0)
            ' Mid is 1-based, so this takes the letter after a one-character prefix such as "/" or
            ' "-". An argument of only one character yields an empty string.
            strCommande = Mid(My.Application.CommandLineArgs.Item(1), 2, 1)
        Catch ex As Exception
            MsgBox("Problème lors de la lecture des paramêtres")
        End Try

        ' Only the file named on the command line is checked. For E and P that is the
        ' highest-numbered batch, and the lower-numbered files are assumed to sit beside it.
        If My.Computer.FileSystem.FileExists(strParametres) Then
            PrintRappel1()
        Else
            Me.Close()
        End If

    End Sub

   

  
    ''' <summary>
    ''' Dispatches on strCommande. All branches share one ListLabel instance, which is disposed
    ''' inside each branch. When the branch ends, TopMost is reset and the form closes.
    ''' </summary>
    Private Sub PrintRappel1()

        Dim llAllFusion As ListLabel
        llAllFusion = New ListLabel
        llAllFusion.LicensingInfo = "YOUR_LICENSING_INFO"
        Dim DSAll As System.Data.DataSet = Nothing
        Dim DTUnique As System.Data.DataTable = Nothing
        Dim DC As System.Data.DataColumn = Nothing
        Dim DR, DRR As System.Data.DataRow
        Dim DeuxDecimales As Boolean
        Dim CultureSysteme, CultureUIApplication, CultureApplication As System.Globalization.CultureInfo

        ' The E, D and P branches rebuild the same Detail_Rappel table. E and P repeat it once per
        ' numbered file.
        Select Case Me.strCommande

            Case "E"
                ' The count is the text between the last "_" and the last ".". For
                ' "C:\Temp\Rappel_3.xml" that is "3", giving i = 1, 2, 3. A path without "_" or
                ' without a numeric part there makes CInt or Substring throw.
                For i = 1 To CInt(strParametres.Substring(strParametres.LastIndexOf("_") + 1, strParametres.LastIndexOf(".") - (strParametres.LastIndexOf("_") + 1)))
                    DSAll = New DataSet()
                    ' Loads "<prefix>_i.xml". The code expects at least two tables: table 0 holds
                    ' clients, including CodeClient and DesignerModel, and table 1 holds the
                    ' detail lines.
                    DSAll.ReadXml(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".xml")

                    ' A fresh typed table replaces the detail table read from XML. Columns 6 to 9
                    ' are Decimal, so the report sees numbers rather than text.
                    DTUnique = New DataTable("Detail_Rappel")
                    DC = New DataColumn("CodeClient", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Numero", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("RefDocument", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("CodeJournal", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("DateFacture", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("DateEcheance", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Solde", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("SoldeDev", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Montant", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("MontantDev", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("CodeDevise", GetType(System.String))
                    DTUnique.Columns.Add(DC)


                    ' Columns are copied by position, not by name. The XML detail table must
                    ' therefore keep this 11-column order: the six text columns, the four amounts,
                    ' then CodeDevise.
                    For Each DR In DSAll.Tables(1).Rows
                        DRR = DTUnique.NewRow
                        ' The text columns and CodeDevise are set before the Try. A row whose
                        ' amount conversion fails is simply never added.
                        DRR(0) = DR(0)
                        DRR(1) = DR(1)
                        DRR(2) = DR(2)
                        DRR(3) = DR(3)
                        DRR(4) = DR(4)
                        DRR(5) = DR(5)
                        DRR(10) = DR(10)

                        CultureSysteme = My.Computer.Info.InstalledUICulture
                        CultureApplication = My.Application.Culture
                        CultureUIApplication = My.Application.UICulture

                        Try
                            ' CDec converts using the current culture. An amount written with a
                            ' decimal separator that differs from the culture's can therefore fail
                            ' and drop the row.
                            DRR(6) = CDec(DR(6))
                            DRR(7) = CDec(DR(7))
                            DRR(8) = CDec(DR(8))
                            DRR(9) = CDec(DR(9))
                            DTUnique.Rows.Add(DRR)
                        Catch ex As Exception
                            ' Shows the UI culture's currency separator to help diagnose a
                            ' separator mismatch. Processing then continues with the next row.
                            MsgBox("Probleme lors de la lecture des Cultureinfo : " + CultureUIApplication.NumberFormat.CurrencyDecimalSeparator)
                        End Try

                    Next

                    ' Swaps the XML detail table for the typed one. The typed table becomes
                    ' Tables(1), and the relation below relies on that position.
                    DSAll.Tables.RemoveAt(1)
                    DSAll.Tables.Add(DTUnique)

                    ' Adding the relation also creates constraints. CodeClient must be unique in
                    ' table 0, and every detail CodeClient must exist there, or Add throws. This
                    ' is outside the inner Try, so a failure leaves PrintRappel1.
                    Dim DtR As New DataRelation("RelClientsDetails", DSAll.Tables(0).Columns("CodeClient"), DSAll.Tables(1).Columns("CodeClient"))
                    DSAll.Relations.Add(DtR)

                    ' Copies the layout named in the first client row to "<prefix>_i.lst". Each
                    ' batch is printed from its own copy, and the copies are removed after the
                    ' loop.
                    My.Computer.FileSystem.CopyFile(DSAll.Tables(0).Rows(0)("DesignerModel"), strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".lst")

                    Try

                        ' Lets the project file be created if it does not exist yet.
                        llAllFusion.AutoFileAlsoNew = True
                        llAllFusion.AdvancedDataBinding = False
                        llAllFusion.AutoMasterMode = combit.ListLabel16.LlAutoMasterMode.AsFields
                        ' The data member "Rappel_1" must name a table in this DataSet. The D
                        ' branch binds to "Rappel" instead.
                        llAllFusion.SetDataBinding(DSAll, "Rappel_1")
                        llAllFusion.AutoProjectFile = strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".lst"
                        ' The file-selection dialog, print-options dialog and progress box are all
                        ' suppressed, so the job runs without user interaction.
                        llAllFusion.AutoShowSelectFile = False
                        llAllFusion.AutoShowPrintOptions = False
                        llAllFusion.AutoBoxType = combit.ListLabel16.LlBoxType.None

                        ' The ListLabel instance is reused across iterations, so the previous
                        ' batch's export settings are cleared first.
                        llAllFusion.ExportOptions.Clear()
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportTarget, "PDF")
                        ' Builds the file name from the part of the path after the last "\". For
                        ' "C:\Temp\Rappel_3.xml" and i = 2 this gives "Rappel_2.pdf". The next
                        ' line supplies the folder "C:\Temp\".
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportFile, strParametres.Substring(strParametres.LastIndexOf("\") + 1).Substring(0, strParametres.Substring(strParametres.LastIndexOf("\") + 1).LastIndexOf("_") + 1) & CStr(i) & ".pdf")
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportPath, strParametres.Substring(0, strParametres.LastIndexOf("\") + 1))
                        ' Quiet export with no result display, so each PDF is written without
                        ' opening a viewer.
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportQuiet, "1")
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportShowResult, "0")

                        'Attention en mode Exporter cette méthode imprime directement  
                        llAllFusion.Print()

                    Catch ex As Exception
                        ' Matches the exact text of the user-abort message so a cancelled print is
                        ' not reported. Other errors are shown, and the loop moves to the next
                        ' batch.
                        If ex.Message <> "User aborted - The user aborted the current action." Then
                            MsgBox("Erreur : " + ex.Message, MsgBoxStyle.Exclamation, "Erreur List & Labels")
                        End If
                    End Try

                Next

                ' Disposed only after all batches, because the single instance serves every
                ' iteration.
                llAllFusion.Dispose()

                For i = 1 To CInt(strParametres.Substring(strParametres.LastIndexOf("_") + 1, strParametres.LastIndexOf(".") - (strParametres.LastIndexOf("_") + 1)))

                    ' Removes the per-batch layout copies made above. The PDFs stay in the data
                    ' folder.
                    My.Computer.FileSystem.DeleteFile(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".lst")

                Next
            ' Design mode works on the single file named by strParametres, not on a numbered
            ' series.
            Case "D"

                ' One Try covers the whole branch. Any failure in loading, building, the relation
                ' or the designer ends it with one message.
                Try
                    'Lecture du Fichier Dataset
                    DSAll = New DataSet()
                    DSAll.ReadXml(strParametres)


                    'Creation des tables
                    DTUnique = New DataTable("Detail_Rappel")
                    DC = New DataColumn("CodeClient", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Numero", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("RefDocument", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("CodeJournal", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("DateFacture", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("DateEcheance", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Solde", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("SoldeDev", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Montant", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("MontantDev", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("CodeDevise", GetType(System.String))
                    DTUnique.Columns.Add(DC)

                    CultureSysteme = My.Computer.Info.InstalledUICulture
                    CultureApplication = My.Application.Culture
                    CultureUIApplication = My.Application.UICulture

                    ' Set from the UI culture's currency decimal separator. True when that
                    ' separator is ".".
                    DeuxDecimales = False

                    If CultureUIApplication.NumberFormat.CurrencyDecimalSeparator = "." Then
                        DeuxDecimales = True
                    End If

                    ' Unlike E and P, the whole row copy, text columns included, is inside the
                    ' Try, so a failed row is skipped with the exception text shown.
                    For Each DR In DSAll.Tables(1).Rows
                        Try
                            DRR = DTUnique.NewRow
                            DRR(0) = DR(0)
                            DRR(1) = DR(1)
                            DRR(2) = DR(2)
                            DRR(3) = DR(3)
                            DRR(4) = DR(4)
                            DRR(5) = DR(5)
                            DRR(6) = CDec(DR(6))
                            DRR(7) = CDec(DR(7))
                            DRR(8) = CDec(DR(8))
                            DRR(9) = CDec(DR(9))
                            DRR(10) = DR(10)
                            DTUnique.Rows.Add(DRR)
                        Catch ex As Exception
                            MsgBox("Probleme lors de la lecture des Cultureinfo : " + CultureUIApplication.NumberFormat.CurrencyDecimalSeparator + " - Erreur : " + ex.Message, MsgBoxStyle.Exclamation, "ZensaDex-Compta +")
                        End Try

                    Next


                    DSAll.Tables.RemoveAt(1)
                    DSAll.Tables.Add(DTUnique)


                    ' Same constraint rules as in E: unique CodeClient in table 0, and every
                    ' detail line matching a client.
                    Dim DtR As New DataRelation("RelClientsDetails", DSAll.Tables(0).Columns("CodeClient"), DSAll.Tables(1).Columns("CodeClient"))
                    DSAll.Relations.Add(DtR)

                    llAllFusion.AutoFileAlsoNew = True
                    llAllFusion.AdvancedDataBinding = False
                    llAllFusion.AutoMasterMode = combit.ListLabel16.LlAutoMasterMode.AsFields
                    ' Binds to "Rappel", so the designer sees the client table with its related
                    ' detail lines as fields.
                    llAllFusion.SetDataBinding(DSAll, "Rappel")
                    ' Opens the designer titled "Rappel" on the layout file named in the first
                    ' client row, editing that file directly rather than a copy.
                    llAllFusion.Design("Rappel", LlProject.List, DSAll.Tables(0).Rows(0)("DesignerModel"), False)

                Catch ex As Exception
                    MsgBox("Erreur : " + ex.Message, MsgBoxStyle.Exclamation, "Erreur List & Labels")
                End Try

                llAllFusion.Dispose()

            ' Same per-batch processing as E, but each batch is exported as a List & Label preview
            ' file. The preview files are then merged and displayed together.
            Case "P"

                'Impression et fusion du document (dans la fenetre d'aperçu)

                For i = 1 To CInt(strParametres.Substring(strParametres.LastIndexOf("_") + 1, strParametres.LastIndexOf(".") - (strParametres.LastIndexOf("_") + 1)))

                    DSAll = New DataSet()
                    DSAll.ReadXml(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".xml")

                    DTUnique = New DataTable("Detail_Rappel")
                    DC = New DataColumn("CodeClient", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Numero", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("RefDocument", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("CodeJournal", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("DateFacture", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("DateEcheance", GetType(System.String))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Solde", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("SoldeDev", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("Montant", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("MontantDev", GetType(System.Decimal))
                    DTUnique.Columns.Add(DC)
                    DC = New DataColumn("CodeDevise", GetType(System.String))
                    DTUnique.Columns.Add(DC)


                    ' Row copying matches the E branch: text columns first, amounts parsed in the
                    ' Try, rows with bad amounts skipped.
                    For Each DR In DSAll.Tables(1).Rows
                        DRR = DTUnique.NewRow
                        DRR(0) = DR(0)
                        DRR(1) = DR(1)
                        DRR(2) = DR(2)
                        DRR(3) = DR(3)
                        DRR(4) = DR(4)
                        DRR(5) = DR(5)
                        DRR(10) = DR(10)

                        CultureSysteme = My.Computer.Info.InstalledUICulture
                        CultureApplication = My.Application.Culture
                        CultureUIApplication = My.Application.UICulture

                        Try
                            DRR(6) = CDec(DR(6))
                            DRR(7) = CDec(DR(7))
                            DRR(8) = CDec(DR(8))
                            DRR(9) = CDec(DR(9))
                            DTUnique.Rows.Add(DRR)
                        Catch ex As Exception
                            MsgBox("Probleme lors de la lecture des Cultureinfo : " + CultureUIApplication.NumberFormat.CurrencyDecimalSeparator)
                        End Try

                    Next

                    DSAll.Tables.RemoveAt(1)
                    DSAll.Tables.Add(DTUnique)

                    Dim DtR As New DataRelation("RelClientsDetails", DSAll.Tables(0).Columns("CodeClient"), DSAll.Tables(1).Columns("CodeClient"))
                    DSAll.Relations.Add(DtR)

                    ' Per-batch layout copy, as in E. It is deleted in the final loop.
                    My.Computer.FileSystem.CopyFile(DSAll.Tables(0).Rows(0)("DesignerModel"), strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".lst")

                    Try

                        llAllFusion.AutoFileAlsoNew = True
                        llAllFusion.AdvancedDataBinding = False
                        llAllFusion.AutoMasterMode = combit.ListLabel16.LlAutoMasterMode.AsFields
                        ' Same data member as E, so one layout can serve both the PDF export and
                        ' the preview merge.
                        llAllFusion.SetDataBinding(DSAll, "Rappel_1")

                        llAllFusion.AutoProjectFile = strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".lst"
                        llAllFusion.AutoShowSelectFile = False
                        llAllFusion.AutoShowPrintOptions = False
                        llAllFusion.AutoBoxType = combit.ListLabel16.LlBoxType.None

                        llAllFusion.ExportOptions.Clear()
                        ' "PRV" writes a preview file instead of printing. For "Rappel_3.xml" and
                        ' i = 2 the next line names it "Rappel_2.ll" in the data folder.
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportTarget, "PRV")
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportFile, strParametres.Substring(strParametres.LastIndexOf("\") + 1).Substring(0, strParametres.Substring(strParametres.LastIndexOf("\") + 1).LastIndexOf("_") + 1) & CStr(i) & ".ll")
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportPath, strParametres.Substring(0, strParametres.LastIndexOf("\") + 1))
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportQuiet, "1")
                        llAllFusion.ExportOptions.Add(LlExportOption.ExportShowResult, "0")

                        'Attention en mode Exporter cette méthode imprime directement  
                        llAllFusion.Print()

                    Catch ex As Exception
                        If ex.Message <> "User aborted - The user aborted the current action." Then
                            MsgBox("Erreur : " + ex.Message, MsgBoxStyle.Exclamation, "Erreur List & Labels")
                        End If
                    End Try

                Next

                'Création du fichier Previewfile regroupant tous les aperçus
                Dim AllPreviewFile As PreviewFile

                ' Batch 1's preview file is the merge target: every later batch is appended onto
                ' "<prefix>_1.ll".
                AllPreviewFile = New PreviewFile(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & "1" & ".ll", False)
                ' Starts at 2 because batch 1 is already the target. With a count of 1 the loop is
                ' skipped and only batch 1 is shown.
                For i = 2 To CInt(strParametres.Substring(strParametres.LastIndexOf("_") + 1, strParametres.LastIndexOf(".") - (strParametres.LastIndexOf("_") + 1)))
                    Dim TempPreviewFile As PreviewFile
                    TempPreviewFile = New PreviewFile(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".ll", True)
                    AllPreviewFile.Append(TempPreviewFile)
                    ' Each source file is disposed right after appending, before the next one is
                    ' opened.
                    TempPreviewFile.Dispose()
                Next
                ' The merged file is released here, before it is displayed. It is then shown by
                ' file name and folder, with this form's handle as the parent window.
                AllPreviewFile.Dispose()

                'Affichage du fichier fusionné dans la fenetre Prévisualisation
                llAllFusion.Core.LlPreviewDisplay(strParametres.Substring(strParametres.LastIndexOf("\") + 1).Substring(0, strParametres.Substring(strParametres.LastIndexOf("\") + 1).LastIndexOf("_") + 1) & "1" & ".ll", Mid(strParametres, 1, strParametres.LastIndexOf("\") + 1), Me.Handle)

                ' The instance is disposed after the preview call returns. Only then does the
                ' cleanup loop run.
                llAllFusion.Dispose()

                'Attente de la fermeture de la fenetre Preview
                'Suppression des fichiers Label intermediaires
                For i = 1 To CInt(strParametres.Substring(strParametres.LastIndexOf("_") + 1, strParametres.LastIndexOf(".") - (strParametres.LastIndexOf("_") + 1)))
                    ' Deletes the layout copy and the preview file for every batch, including the
                    ' merged "_1.ll". The shown merge exists only while the preview is open.
                    My.Computer.FileSystem.DeleteFile(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".lst")
                    My.Computer.FileSystem.DeleteFile(strParametres.Substring(0, strParametres.LastIndexOf("_") + 1) & CStr(i) & ".ll")
                Next

        End Select

        ' Clears TopMost before closing, whichever branch ran.
        Me.TopMost = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Creates its own ListLabel and, for D or P, sets the same options as PrintRappel1, but with
    ''' AdvancedDataBinding on. It sets no data binding and starts no print or design itself.
    ''' </summary>
    Private Sub Print()

        Dim llSimpleSingleMailing As ListLabel
        llSimpleSingleMailing = New ListLabel
        llSimpleSingleMailing.LicensingInfo = "YOUR_LICENSING_INFO"

        Select Case Me.strCommande

            Case "D"
                'Impression et sauvegarde du document sous nom de model-fichier.pdf

                Try

                    llSimpleSingleMailing.AutoFileAlsoNew = True
                    ' True here, whereas PrintRappel1 sets AdvancedDataBinding to False in every
                    ' branch.
                    llSimpleSingleMailing.AdvancedDataBinding = True
                    llSimpleSingleMailing.AutoMasterMode = combit.ListLabel16.LlAutoMasterMode.AsFields


                Catch ex As Exception
                    MsgBox("Erreur : " + ex.Message, MsgBoxStyle.Exclamation, "Erreur List & Labels")
                End Try

            Case "P"
                'Impression et fusion du document (dans la fenetre d'aperçu)

                Try

                    llSimpleSingleMailing.AutoFileAlsoNew = True
                    llSimpleSingleMailing.AdvancedDataBinding = True
                    llSimpleSingleMailing.AutoMasterMode = combit.ListLabel16.LlAutoMasterMode.AsFields

                Catch ex As Exception
                    ' Same exact-text check as in PrintRappel1, so a user abort stays silent.
                    If ex.Message <> "User aborted - The user aborted the current action." Then
                        MsgBox("Erreur : " + ex.Message, MsgBoxStyle.Exclamation, "Erreur List & Labels")
                    End If
                End Try

        End Select

    End Sub

End Class
