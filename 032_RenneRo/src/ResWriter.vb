' Rebuilds a localization .resx file from a live Windows Forms control tree. SaveToResourceFile
' first copies the current file to a backup folder under a timestamped name, then opens a
' ResXResourceWriter on the original path. FillFromResourceFile copies every existing string entry
' into that writer and builds a Collection keyed by resource name. FetchTextFromAllControls then
' walks the controls recursively, adding new captions, grid column headers, context-menu items and
' tool-strip button texts and tooltips under keys from Utility.CreateKey, and registering each key
' so later repeats are skipped. Generate completes the file with old and new entries together.
Imports System.Resources
Imports System.IO
Imports System.Windows
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.CodeDom.Compiler

Public Class ResWriter
    ''' <summary>
    ''' Shared by all three methods and non-Nothing only during SaveToResourceFile, which creates it
    ''' before FillFromResourceFile runs; both FillFromResourceFile and FetchTextFromAllControls add
    ''' to it, so neither can run outside that sequence.
    ''' </summary>
    Private m_ResourceWriter As ResXResourceWriter
    Private mvarUtil As Utility

    Sub New()
        mvarUtil = New Utility()
    End Sub

    ''' <summary>
    ''' Walks controlsColl and every nested control; count rises once per control whose Text is not
    ''' Nothing, at any depth. A caption is skipped when its key is among the keys loaded from the
    ''' file or already written.
    ''' </summary>
    Private Sub FetchTextFromAllControls(ByVal controlsColl As Control.ControlCollection, ByRef count As Integer, ByVal KeyValueCollection As Collection)
        For Each ctrl As Control In controlsColl
            If ctrl.Text IsNot Nothing Then
                ' Counted before any filtering, so TextBoxes, NumericUpDowns, empty captions and
                ' already-known keys all still add to the total the save returns.
                count += 1
                ' The Text of a TextBox or NumericUpDown is the value being edited rather than a
                ' label, so it is never written.
                If Not (TypeOf ctrl Is TextBox Or TypeOf ctrl Is NumericUpDown Or ctrl.Text = "") Then
                    ' A control whose Tag string equals the NA resource text is left out, but its
                    ' children are still walked by the recursive call at the end of the loop.
                    If CType(ctrl.Tag, String) <> My.Resources.NA Then
                        'added write to resource file
                        If Not KeyValueCollection.Contains(mvarUtil.CreateKey(ctrl.Text)) Then
                            m_ResourceWriter.AddResource(mvarUtil.CreateKey(ctrl.Text), ctrl.Text)
                            ' Collection.Add takes the item first and the key second, so Contains
                            ' looks up by resource name while the caption is the stored value.
                            KeyValueCollection.Add(ctrl.Text, mvarUtil.CreateKey(ctrl.Text))
                        End If
                    End If
                End If
                ' Grid headers are read outside the caption filter above, so a TextBox-free grid
                ' tagged NA still contributes its column headers.
                If TypeOf ctrl Is DataGridView Then
                    Dim dg As DataGridView = CType(ctrl, DataGridView)
                    For i As Integer = 0 To dg.ColumnCount - 1
                        Dim st As String = mvarUtil.CreateKey(dg.Columns(i).HeaderText)
                        ' An empty or Nothing header gives an empty key from CreateKey and is
                        ' skipped.
                        If st <> String.Empty Then
                            If Not KeyValueCollection.Contains(st) Then
                                m_ResourceWriter.AddResource(st, dg.Columns(i).HeaderText)
                                KeyValueCollection.Add(dg.Columns(i).HeaderText, st)
                            End If
                        End If
                    Next
                End If
                ' Only the strip's top-level items are read; items nested under a context-menu
                ' item are not visited.
                If TypeOf ctrl Is ContextMenuStrip Then
                    Dim cms As ContextMenuStrip = CType(ctrl, ContextMenuStrip)
                    For i As Integer = 0 To cms.Items.Count - 1
                        Dim st As String = mvarUtil.CreateKey(cms.Items(i).Text)
                        If st <> String.Empty Then
                            If Not KeyValueCollection.Contains(st) Then
                                m_ResourceWriter.AddResource(st, cms.Items(i).Text)
                                KeyValueCollection.Add(cms.Items(i).Text, st)
                            End If
                        End If
                    Next
                End If
                ' StatusStrip and MenuStrip derive from ToolStrip and are excluded here, so their
                ' items are not collected. A ContextMenuStrip also passes this test, but keys
                ' written by the block above are already in the collection and are not added
                ' twice.
                If TypeOf ctrl Is ToolStrip And Not TypeOf ctrl Is StatusStrip And Not TypeOf ctrl Is MenuStrip Then
                    Dim tstp As ToolStrip = CType(ctrl, ToolStrip)
                    For i As Integer = 0 To tstp.Items.Count - 1
                        ' Only buttons, drop-down buttons and split buttons are read; labels,
                        ' separators and other item types are ignored. The three types are
                        ' siblings, so at most one branch matches an item.
                        If TypeOf tstp.Items(i) Is ToolStripButton Then
                            Dim tsb As ToolStripButton = CType(tstp.Items(i), ToolStripButton)

                            Dim _textkey As String = mvarUtil.CreateKey(tsb.Text)
                            If _textkey <> String.Empty Then
                                If Not KeyValueCollection.Contains(_textkey) Then
                                    m_ResourceWriter.AddResource(_textkey, tsb.Text)
                                    KeyValueCollection.Add(tsb.Text, _textkey)
                                End If
                            End If
                            ' The tooltip gets its own key by the same rule; when it equals the
                            ' button text the key matches and a single entry results.
                            Dim _TooltipKey As String = mvarUtil.CreateKey(tsb.ToolTipText)
                            If _TooltipKey <> String.Empty Then
                                If Not KeyValueCollection.Contains(_TooltipKey) Then
                                    m_ResourceWriter.AddResource(_TooltipKey, tsb.ToolTipText)
                                    KeyValueCollection.Add(tsb.ToolTipText, _TooltipKey)
                                End If
                            End If
                        End If
                        If TypeOf tstp.Items(i) Is ToolStripDropDownButton Then
                            Dim tsb As ToolStripDropDownButton = CType(tstp.Items(i), ToolStripDropDownButton)

                            Dim _textkey As String = mvarUtil.CreateKey(tsb.Text)
                            If _textkey <> String.Empty Then
                                If Not KeyValueCollection.Contains(_textkey) Then
                                    m_ResourceWriter.AddResource(_textkey, tsb.Text)
                                    KeyValueCollection.Add(tsb.Text, _textkey)
                                End If
                            End If
                            Dim _TooltipKey As String = mvarUtil.CreateKey(tsb.ToolTipText)
                            If _TooltipKey <> String.Empty Then
                                If Not KeyValueCollection.Contains(_TooltipKey) Then
                                    m_ResourceWriter.AddResource(_TooltipKey, tsb.ToolTipText)
                                    KeyValueCollection.Add(tsb.ToolTipText, _TooltipKey)
                                End If
                            End If

                            ' Only the first level of the drop-down is read; items nested under a
                            ' drop-down item are not visited.
                            For j As Integer = 0 To tsb.DropDownItems.Count - 1


                                _textkey = mvarUtil.CreateKey(tsb.DropDownItems(j).Text)
                                If _textkey <> String.Empty Then
                                    If Not KeyValueCollection.Contains(_textkey) Then
                                        m_ResourceWriter.AddResource(_textkey, tsb.DropDownItems(j).Text)
                                        KeyValueCollection.Add(tsb.DropDownItems(j).Text, _textkey)
                                    End If
                                End If
                                _TooltipKey = mvarUtil.CreateKey(tsb.DropDownItems(j).ToolTipText)
                                If _TooltipKey <> String.Empty Then
                                    If Not KeyValueCollection.Contains(_TooltipKey) Then
                                        m_ResourceWriter.AddResource(_TooltipKey, tsb.DropDownItems(j).ToolTipText)
                                        KeyValueCollection.Add(tsb.DropDownItems(j).ToolTipText, _TooltipKey)

                                    End If
                                End If
                            Next
                        End If
                        ' ToolStripSplitButton does not derive from ToolStripDropDownButton, so it
                        ' needs this separate branch with the same steps.
                        If TypeOf tstp.Items(i) Is ToolStripSplitButton Then
                            Dim tsb As ToolStripSplitButton = CType(tstp.Items(i), ToolStripSplitButton)

                            Dim _textkey As String = mvarUtil.CreateKey(tsb.Text)
                            If _textkey <> String.Empty Then
                                If Not KeyValueCollection.Contains(_textkey) Then
                                    m_ResourceWriter.AddResource(_textkey, tsb.Text)
                                    KeyValueCollection.Add(tsb.Text, _textkey)
                                End If
                            End If
                            Dim _TooltipKey As String = mvarUtil.CreateKey(tsb.ToolTipText)
                            If _TooltipKey <> String.Empty Then
                                If Not KeyValueCollection.Contains(_TooltipKey) Then
                                    m_ResourceWriter.AddResource(_TooltipKey, tsb.ToolTipText)
                                    KeyValueCollection.Add(tsb.ToolTipText, _TooltipKey)
                                End If
                            End If

                            For j As Integer = 0 To tsb.DropDownItems.Count - 1


                                _textkey = mvarUtil.CreateKey(tsb.DropDownItems(j).Text)
                                If _textkey <> String.Empty Then
                                    If Not KeyValueCollection.Contains(_textkey) Then
                                        m_ResourceWriter.AddResource(_textkey, tsb.DropDownItems(j).Text)
                                        KeyValueCollection.Add(tsb.DropDownItems(j).Text, _textkey)
                                    End If
                                End If
                                _TooltipKey = mvarUtil.CreateKey(tsb.DropDownItems(j).ToolTipText)
                                If _TooltipKey <> String.Empty Then
                                    If Not KeyValueCollection.Contains(_TooltipKey) Then
                                        m_ResourceWriter.AddResource(_TooltipKey, tsb.DropDownItems(j).ToolTipText)
                                        KeyValueCollection.Add(tsb.DropDownItems(j).ToolTipText, _TooltipKey)

                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Else
                mvarUtil.WriteLog("FetchTextFromAllControls : Control Ignored  " & ctrl.ToString())
            End If
            ' Recursion runs for every control, counted or not, so children of filtered or
            ' Text-less controls are still processed, depth first after their parent.
            FetchTextFromAllControls(ctrl.Controls, count, KeyValueCollection)
        Next
    End Sub

    ''' <summary>
    ''' Returns the number of controls with non-Nothing Text seen in the walk; with no As clause the
    ''' result is an Object holding that Integer. Errors show a message box and are not rethrown, so
    ''' a failed save returns the count reached so far, 0 if it failed before the walk.
    ''' </summary>
    Public Function SaveToResourceFile(controlsColl As Control.ControlCollection, form_Name As String)
        Dim controlCount As Integer = 0

        Try

            ' The same file is the source of the existing entries and the target that is
            ' rewritten.
            Dim filename As String = "E:\HyDraw CAD2019 Series\SourceCode\RenneRo\RenneRo\HyDrawCADLocalization.resx"
            ' File.Copy overwrites any fixed-name copy left behind; it is renamed away just
            ' below.
            File.Copy(filename, "E:\HyDraw CAD2019 Series\SourceCode\HyDraw ResourceBackup\HyDrawCADLocalization.resx", True)
            ' Time parts are not padded: on 3 May 2024 at 14:05:09 the suffix is
            ' "_20240503_14_5_9.resx". Two saves in the same second give the same name, and the
            ' rename throws and stops that save.
            Dim resourceFilePath_backup As String = "HyDrawCADLocalization_" & Now.ToString("yyyyMMdd") & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".resx"
            ' RenameFile takes a bare name, so the timestamped backup stays in the backup folder
            ' and the fixed-name copy no longer exists afterwards.
            My.Computer.FileSystem.RenameFile("E:\HyDraw CAD2019 Series\SourceCode\HyDraw ResourceBackup\HyDrawCADLocalization.resx", resourceFilePath_backup)


            ' Must exist before FillFromResourceFile runs, because that method copies existing
            ' entries straight into this writer.
            m_ResourceWriter = New ResXResourceWriter(filename)

            ' FillFromResourceFile always assigns a new Collection first, so this is not Nothing
            ' when Contains is called below, even if reading the file fails.
            Dim resourceCollection As Collection = Nothing
            'get the already localized values from the existing resource file 
            FillFromResourceFile(filename, resourceCollection)
            Dim fname As String = mvarUtil.CreateKey(form_Name)
            ' The form's own name becomes a key only when it is non-empty and not already in the
            ' file.
            If Not resourceCollection.Contains(fname) And Not (fname = String.Empty) Then
                m_ResourceWriter.AddResource(fname, form_Name)
            End If
            FetchTextFromAllControls(controlsColl, controlCount, resourceCollection)
            ' Generate completes the document holding the carried-over and new entries; Close here
            ' and in Finally releases the file.
            m_ResourceWriter.Generate()
            m_ResourceWriter.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Runs on both paths so the file is released even when a step above throws; clearing
            ' the field leaves no closed writer for a later save.
            If m_ResourceWriter IsNot Nothing Then m_ResourceWriter.Close()
            m_ResourceWriter = Nothing
        End Try

        Return controlCount
    End Function
    'retrieve the value from the resource file and fill the collection
    Public Sub FillFromResourceFile(filename As String, ByRef KeyValueCollection As Collection)
        Try
            ' Assigned before anything can throw, so the caller always gets a Collection, empty if
            ' the file is missing or unreadable.
            KeyValueCollection = New Collection
            Dim resXReader As ResXResourceReader = New ResXResourceReader(filename)
            Dim dictEnumerator As IDictionaryEnumerator = resXReader.GetEnumerator()

            Do While dictEnumerator.MoveNext
                ' Only string values are carried into the writer and the key set; entries of other
                ' types are not re-added, so they are absent from the rewritten file.
                If dictEnumerator.Value IsNot Nothing AndAlso dictEnumerator.Value.GetType() Is GetType(String) Then
                    m_ResourceWriter.AddResource(dictEnumerator.Key, dictEnumerator.Value)
                    ' Collection keys must be unique, so this guard stops a key repeated in the
                    ' file from making Add throw.
                    If Not KeyValueCollection.Contains(dictEnumerator.Key) Then
                        KeyValueCollection.Add(dictEnumerator.Value, dictEnumerator.Key)
                    End If
                End If
            Loop

            ' Any failure ends the loop and goes to the Catch, so entries after it are neither
            ' copied nor keyed.
            resXReader.Close()
        Catch ex As Exception
            mvarUtil.WriteLog("FillFromResourceFile - " & ex.Message)
        End Try
    End Sub
End Class
