' Stand-in for the List & Label 16 reporting engine, a commercial Windows component that is not
' rebuilt here. It holds only the members that FenveRio calls: Print writes a plain-text report of
' the bound data, the preview and the designer are plain windows, and no licence is checked.

Public Enum LlAutoMasterMode
    AsFields
End Enum

Public Enum LlBoxType
    None
End Enum

Public Enum LlExportOption
    ExportTarget
    ExportFile
    ExportPath
    ExportQuiet
    ExportShowResult
End Enum

Public Enum LlProject
    List
End Enum

Public Class ListLabel
    Implements IDisposable

    Private boundData As DataSet
    Private boundMember As String

    Public Property LicensingInfo As String
    Public Property AutoFileAlsoNew As Boolean
    Public Property AdvancedDataBinding As Boolean
    Public Property AutoMasterMode As LlAutoMasterMode
    Public Property AutoProjectFile As String
    Public Property AutoShowSelectFile As Boolean
    Public Property AutoShowPrintOptions As Boolean
    Public Property AutoBoxType As LlBoxType
    Public ReadOnly Property ExportOptions As New Dictionary(Of LlExportOption, String)
    Public ReadOnly Property Core As New LlCore

    Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
        boundData = CType(dataSource, DataSet)
        boundMember = dataMember
    End Sub

    ''' <summary>
    ''' Writes the report to ExportPath joined with ExportFile, the same text for every target: the
    ''' project file's text, then each row of the master table with its detail rows.
    ''' </summary>
    Public Sub Print()
        Dim report As New System.Text.StringBuilder(File.ReadAllText(AutoProjectFile))
        Dim master As DataTable = If(boundData.Tables.Contains(boundMember), boundData.Tables(boundMember), boundData.Tables(0))
        For Each row As DataRow In master.Rows
            report.AppendLine()
            For Each column As DataColumn In master.Columns
                report.AppendLine(column.ColumnName & ": " & row(column).ToString())
            Next
            For Each relation As DataRelation In master.ChildRelations
                For Each detail As DataRow In row.GetChildRows(relation)
                    report.AppendLine("    " & String.Join(" | ", detail.ItemArray))
                Next
            Next
        Next
        File.WriteAllText(Path.Combine(ExportOptions(LlExportOption.ExportPath), ExportOptions(LlExportOption.ExportFile)), report.ToString())
    End Sub

    ''' <summary>
    ''' Shows the project file's text for editing beside the fields of the bound data, and saves the
    ''' text to the project file when the window is closed.
    ''' </summary>
    Public Sub Design(ByVal title As String, ByVal project As LlProject, ByVal projectFile As String, ByVal showFileSelect As Boolean)
        Dim text As String = ""
        If File.Exists(projectFile) OrElse Not AutoFileAlsoNew Then text = File.ReadAllText(projectFile)
        Dim fields As New List(Of String)
        For Each table As DataTable In boundData.Tables
            For Each column As DataColumn In table.Columns
                fields.Add(table.TableName & "." & column.ColumnName)
            Next
        Next
        File.WriteAllText(projectFile, StandInWindow.Show(title & " - " & projectFile, text, True, fields))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

Public Class LlCore

    ''' <summary>Shows the preview file (path joined with fileName) read-only until the window is closed.</summary>
    Public Sub LlPreviewDisplay(ByVal fileName As String, ByVal path As String, ByVal parentWindow As IntPtr)
        Dim previewFile As String = System.IO.Path.Combine(path, fileName)
        StandInWindow.Show(System.IO.Path.GetFileName(previewFile), File.ReadAllText(previewFile), False, New List(Of String))
    End Sub

End Class

Friend Module StandInWindow

    ''' <summary>
    ''' Shows the text in a modal window beside a list of fields; it closes on Escape or its close box
    ''' and returns the text as it then stands.
    ''' </summary>
    Friend Function Show(ByVal title As String, ByVal text As String, ByVal editable As Boolean, ByVal fields As List(Of String)) As String
        Using window As New Form With {.Text = title, .KeyPreview = True, .Size = New Drawing.Size(700, 500)}
            Dim box As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .ReadOnly = Not editable, .Text = text}
            window.Controls.Add(box)
            If fields.Count > 0 Then
                Dim list As New ListBox With {.Dock = DockStyle.Left, .Width = 200}
                list.Items.AddRange(fields.ToArray())
                window.Controls.Add(list)
            End If
            AddHandler window.KeyDown, Sub(sender, e) If e.KeyCode = Keys.Escape Then window.Close()
            window.ShowDialog()
            Return box.Text
        End Using
    End Function

End Module
