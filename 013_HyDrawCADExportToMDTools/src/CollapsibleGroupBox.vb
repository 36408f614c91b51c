''' <summary>
''' A group of controls under a caption bar that folds away: clicking the caption (or its +/- sign)
''' collapses the group to the bar or expands it again, and ExpandedOrCollapsed tells the form.
''' </summary>
Public Class CollapsibleGroupBox
    Inherits System.Windows.Forms.Panel

    Public Event ExpandedOrCollapsed(ByVal sender As Object, ByVal Expanded As Boolean)

    Private WithEvents CaptionBar As New Label
    Private mvarExpanded As Boolean = True
    Private mvarHideIcon As Boolean
    Private mvarCaption As String = String.Empty
    Private ExpandedHeight As Integer

    Public Sub New()
        CaptionBar.Dock = DockStyle.Top
        CaptionBar.Height = 20
        CaptionBar.TextAlign = ContentAlignment.MiddleLeft
        Controls.Add(CaptionBar)
        ShowCaption()
    End Sub

    Public Property Caption As String
        Get
            Return mvarCaption
        End Get
        Set(ByVal value As String)
            mvarCaption = value
            ShowCaption()
        End Set
    End Property

    Public Property CaptionBackColor As Color
        Get
            Return CaptionBar.BackColor
        End Get
        Set(ByVal value As Color)
            CaptionBar.BackColor = value
        End Set
    End Property

    Public Property GroupBackColor As Color
        Get
            Return BackColor
        End Get
        Set(ByVal value As Color)
            BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the +/- sign before the caption.
    ''' </summary>
    Public Property HideIcon As Boolean
        Get
            Return mvarHideIcon
        End Get
        Set(ByVal value As Boolean)
            mvarHideIcon = value
            ShowCaption()
        End Set
    End Property

    ''' <summary>
    ''' Collapsed, only the caption bar shows; the height the group had comes back on expanding.
    ''' </summary>
    Public Property Expanded As Boolean
        Get
            Return mvarExpanded
        End Get
        Set(ByVal value As Boolean)
            If value = mvarExpanded Then Exit Property
            mvarExpanded = value
            If value Then
                Height = ExpandedHeight
            Else
                ExpandedHeight = Height
                Height = CaptionBar.Height
            End If
            For Each c As Control In Controls
                If c IsNot CaptionBar Then c.Visible = value
            Next
            ShowCaption()
            RaiseEvent ExpandedOrCollapsed(Me, value)
        End Set
    End Property

    Private Sub ShowCaption()
        CaptionBar.Text = If(mvarHideIcon, "", If(mvarExpanded, "- ", "+ ")) & mvarCaption
    End Sub

    Private Sub CaptionBar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CaptionBar.Click
        Expanded = Not Expanded
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        CaptionBar.SendToBack()
    End Sub
End Class
