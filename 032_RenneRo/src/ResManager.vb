' Translates Windows Forms captions by using each control's current text as a lookup key into the
' assembly's embedded resources. The constructor fixes the culture to US English and builds the
' ResourceManager. Callers then pass a form's controls and title to UpdateFromResourceFile, which
' walks the control tree, grid headers and tool strip items. Tooltips and context menus are
' handled by separate public methods. Every lookup goes through GetString, and a missing
' translation leaves the original text in place.
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Imports System.Windows.Forms
Imports RenneRo.RalvoVo
Imports RenneRo.My.Resources

Public Class ResManager
    ''' <summary>
    ''' Created in the constructor over the "RenneRo.HyDrawCADLocalization" resources of this
    ''' assembly. GetString depends on it, so no lookup works before construction.
    ''' </summary>
    Dim m_resManager As ResourceManager
    ''' <summary>
    ''' A single Utility instance is shared by every method, both for turning display text into keys
    ''' and for writing log entries.
    ''' </summary>
    Dim mvarUtil As New Utility
    Public Sub New()
        ' Sets both the generated resource class's culture and the thread's UI culture to en-US.
        ' m_resManager.GetString is called without a culture, so it resolves against the thread's
        ' CurrentUICulture set here, whatever the system locale is.
        HyDrawCADLocalization.Culture = New System.Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-Us")
        m_resManager = New ResourceManager("RenneRo.HyDrawCADLocalization", Me.GetType().Assembly)
    End Sub
    ''' <summary>
    ''' Returns whatever culture the generated resource class holds, which is en-US right after
    ''' construction.
    ''' </summary>
    Public Function GetCurrentCulture() As CultureInfo
        Return HyDrawCADLocalization.Culture
    End Function
    Public Function GetEnCurrentCulture() As CultureInfo
        Return New CultureInfo("en-US")
    End Function

    ' Update the UI with Specified Culture
    Private Sub UpdateTextInAllControls(ByVal controlsColl As Control.ControlCollection, ByRef count As Integer)
        ' Walks the collection depth-first. Each control whose Text is not Nothing adds one to
        ' count, and the recursion below visits children of every control, including skipped ones.
        ' The key variables are reused for each lookup.
        Dim key As String = String.Empty
        Dim keyToolTip As String = String.Empty
        Dim str As String = String.Empty

        For Each ctrl As Control In controlsColl
            If ctrl.Text IsNot Nothing Then
                count = count + 1

                ' Update the control text only if it is not tagged "N/A"
                If Not (TypeOf ctrl Is TextBox Or TypeOf ctrl Is NumericUpDown Or ctrl.Text = "") _
                   AndAlso (CStr(ctrl.Tag) <> Resources.NA) Then
                    ' TextBox, NumericUpDown, empty text and controls whose Tag equals
                    ' Resources.NA are left untouched. Every other control gets its text replaced
                    ' only when a translation exists.
                    key = mvarUtil.CreateKey(ctrl.Text)
                    str = GetString(key)
                    If str <> String.Empty Then
                        ctrl.Text = str
                    End If
                End If

                ' Update the Griview Headers
                If TypeOf ctrl Is DataGridView Then
                    ' Grid column headers are translated whenever the control is a DataGridView,
                    ' even if the grid's own Text was skipped by the check above.
                    Dim dataGrid As DataGridView = CType(ctrl, DataGridView)
                    For index As Integer = 0 To dataGrid.ColumnCount - 1
                        key = mvarUtil.CreateKey(dataGrid.Columns(index).HeaderText)
                        str = GetString(key)
                        If str <> String.Empty Then
                            dataGrid.Columns(index).HeaderText = str
                        End If
                    Next
                End If

                ' Update the toolstrip controls
                If TypeOf ctrl Is ToolStrip And Not TypeOf ctrl Is StatusStrip And Not TypeOf ctrl Is MenuStrip Then
                    ' StatusStrip and MenuStrip derive from ToolStrip, so they are excluded
                    ' explicitly. Of the strip's direct items, only ToolStripButton,
                    ' ToolStripDropDownButton and ToolStripSplitButton are translated; other item
                    ' types keep their text.
                    Dim toolstrip As ToolStrip = CType(ctrl, ToolStrip)
                    For index As Integer = 0 To toolstrip.Items.Count - 1
                        If TypeOf toolstrip.Items(index) Is ToolStripButton Then
                            ' Update the toolstripButton
                            Dim buttonStrip As ToolStripButton = CType(toolstrip.Items(index), ToolStripButton)
                            ' Update ToolstripButton Text
                            key = mvarUtil.CreateKey(buttonStrip.Text)
                            str = GetString(key)
                            If str <> String.Empty Then
                                buttonStrip.Text = str
                            End If

                            ' Update Button Tooltip 
                            keyToolTip = mvarUtil.CreateKey(buttonStrip.ToolTipText)
                            ' The tooltip is looked up with its own key, separate from the button
                            ' text, so the two can translate independently.
                            str = GetString(keyToolTip)
                            If str <> String.Empty Then
                                buttonStrip.ToolTipText = str
                            End If
                        End If

                        ' Update the toolstripdropdownButtons
                        If TypeOf toolstrip.Items(index) Is ToolStripDropDownButton Then
                            Dim dropDownButton As ToolStripDropDownButton = CType(toolstrip.Items(index), ToolStripDropDownButton)
                            ' Update ToolstripDropDownButton Text
                            key = mvarUtil.CreateKey(dropDownButton.Text)
                            str = GetString(key)
                            If str <> String.Empty Then
                                dropDownButton.Text = str
                            End If

                            ' Update DropDownButton Tooltip 
                            keyToolTip = mvarUtil.CreateKey(dropDownButton.ToolTipText)
                            str = GetString(keyToolTip)
                            If str <> String.Empty Then
                                dropDownButton.ToolTipText = str
                            End If

                            ' Update Options Text
                            For ctrlIndex As Integer = 0 To dropDownButton.DropDownItems.Count - 1
                                ' Only the first level of drop-down items is translated. Items
                                ' nested inside those items are not visited.
                                key = mvarUtil.CreateKey(dropDownButton.DropDownItems(ctrlIndex).Text)
                                str = GetString(key)
                                If str <> String.Empty Then
                                    dropDownButton.DropDownItems.Item(ctrlIndex).Text = str
                                End If

                                ' Update Options Tooltip Text
                                keyToolTip = mvarUtil.CreateKey(dropDownButton.DropDownItems(ctrlIndex).ToolTipText)
                                str = GetString(keyToolTip)
                                If str <> String.Empty Then
                                    dropDownButton.DropDownItems.Item(ctrlIndex).ToolTipText = str
                                End If

                            Next
                        End If

                        ' Update the toolstripSplitButtons
                        If TypeOf toolstrip.Items(index) Is ToolStripSplitButton Then
                            Dim objToolstripControls As ToolStripSplitButton = CType(toolstrip.Items(index), ToolStripSplitButton)
                            ' Update the Toolstips Text
                            key = mvarUtil.CreateKey(objToolstripControls.Text)
                            ' Split buttons follow the same pattern as drop-down buttons: their
                            ' own text and tooltip first, then the text and tooltip of each direct
                            ' drop-down item.
                            str = GetString(key)
                            If str <> String.Empty Then
                                objToolstripControls.Text = str
                            End If
                            ' Update Tooltips Text
                            keyToolTip = mvarUtil.CreateKey(objToolstripControls.ToolTipText)
                            str = GetString(keyToolTip)
                            If str <> String.Empty Then
                                objToolstripControls.ToolTipText = str
                            End If

                            ' Update the Options Text
                            For subToolstripIndex As Integer = 0 To objToolstripControls.DropDownItems.Count - 1
                                key = mvarUtil.CreateKey(objToolstripControls.DropDownItems.Item(subToolstripIndex).Text)
                                str = GetString(key)
                                If str <> String.Empty Then
                                    objToolstripControls.DropDownItems.Item(subToolstripIndex).Text = str
                                End If
                                ' Update the Options Tooltip Text
                                keyToolTip = mvarUtil.CreateKey(objToolstripControls.DropDownItems.Item(subToolstripIndex).ToolTipText)
                                str = GetString(keyToolTip)
                                If str <> String.Empty Then
                                    objToolstripControls.DropDownItems.Item(subToolstripIndex).ToolTipText = str
                                End If
                            Next
                        End If
                    Next
                End If

            Else
                ' A control with Nothing as its Text is not counted, only logged. Its children are
                ' still processed by the recursive call below.
                mvarUtil.WriteLog("UpdateTextInAllControls : Control Ignored " & ctrl.ToString)
            End If
            ' count is passed ByRef, so the total accumulates across every nesting level and ends
            ' up in the caller's variable.
            UpdateTextInAllControls(ctrl.Controls, count)
        Next
    End Sub

    ''' <summary>
    ''' Recursively translates the tooltips that the given ToolTip component holds for each control.
    ''' Each step is wrapped in its own Try, so an exception on one control is discarded and the
    ''' walk continues with its children and siblings.
    ''' </summary>
    Public Sub UpdateToolTipFromResourseFile(ByVal controlscoll As Control.ControlCollection, ByRef oToolTip As ToolTip)
        Dim currentToolTipKey As String
        Dim currentToolTipValue As String
        Dim strTootipVal As String
        For Each control As Control In controlscoll
            strTootipVal = String.Empty
            Try
                If oToolTip.GetToolTip(control) IsNot Nothing Then
                    strTootipVal = oToolTip.GetToolTip(control)
                    ' Whitespace-only tooltips are skipped, which avoids logging a missing key for
                    ' them.
                    If strTootipVal.Trim <> String.Empty Then
                        currentToolTipKey = mvarUtil.CreateKey(strTootipVal)
                        currentToolTipValue = GetString(currentToolTipKey)
                        If currentToolTipValue <> String.Empty Then
                            oToolTip.SetToolTip(control, currentToolTipValue)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If control.Controls.Count > 0 Then
                    UpdateToolTipFromResourseFile(control.Controls, oToolTip)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Translates only the top-level item texts of the context menu. Sub-items and tooltips are not
    ''' touched.
    ''' </summary>
    Public Sub UpdateContexControls(ByVal oContexControls As ContextMenuStrip)
        Dim key As String = String.Empty
        Dim strValue As String = String.Empty
        For index As Integer = 0 To oContexControls.Items.Count - 1
            key = mvarUtil.CreateKey(oContexControls.Items.Item(index).Text)
            strValue = GetString(key)
            If strValue <> String.Empty Then
                oContexControls.Items.Item(index).Text = strValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' FormTitle is ByRef, so the translated title comes back through the argument; the form's own
    ''' Text is not set here. If an exception occurs, it is logged, and any controls already
    ''' translated keep their new text.
    ''' </summary>
    Public Sub UpdateFromResourceFile(ByVal controlsColl As Control.ControlCollection, ByRef FormTitle As String)
        Try
            Dim count As Integer = 0
            Dim strTitle As String
            ' Update the Title Of the Form with specified culture
            strTitle = GetString(mvarUtil.CreateKey(FormTitle))
            If strTitle <> String.Empty Then
                FormTitle = strTitle
            End If

            UpdateTextInAllControls(controlsColl, count)
        Catch ex As Exception
            mvarUtil.WriteLog("UpdateFromResourceFile - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes the key with RemoveSpecialCharsFromKey before the lookup, but logs the key as
    ''' passed in. An empty key returns String.Empty with no lookup. A key with no resource returns
    ''' Nothing after logging; callers compare with &lt;&gt; String.Empty, and VB string comparison
    ''' treats Nothing as equal to "", so the original text is kept either way.
    ''' </summary>
    Public Function GetString(ByVal key As String) As String
        Dim strValue As String = String.Empty
        Try
            If key <> "" Then
                strValue = m_resManager.GetString(FunctionsAndMethods.RemoveSpecialCharsFromKey(key))
                If strValue Is Nothing Then
                    mvarUtil.WriteLog("Value not found for Key - " & key)
                End If
            End If
        Catch ex As Exception
            ' Any exception from the lookup is logged with the same message as a missing key, and
            ' strValue is returned as it stood.
            mvarUtil.WriteLog("Value not found for Key - " & key)
        End Try
        Return strValue
    End Function

End Class
