Imports System.ComponentModel

Public Class epDate
    Inherits epPanel

    ''' <summary>
    ''' The picker's check box carries whether a date is set and starts checked only when obj.IsSet.
    ''' With the custom format, 5 March 2021 shows as "  05 March 2021, Friday", with month and day
    ''' names following the current culture.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByRef obj As dtDate, ByVal Desc As String)
        MyBase.New("  " & Label, obj, Desc)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        SuspendLayout()
        mDateTimeRight = New DateTimePicker
        mDateTimeRight.Value = obj.Value
        mDateTimeRight.ShowCheckBox = True
        mDateTimeRight.Checked = obj.IsSet
        mDateTimeRight.Format = DateTimePickerFormat.Custom
        mDateTimeRight.CustomFormat = "  dd MMMM yyyy, dddd"

        PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mDateTimeRight})

        mDateTimeRight.Dock = DockStyle.Fill
        mDateTimeRight.Font = ep.NormalFont
        ' The picker's height is pushed to PanelHeight and then read back, so the panel adopts
        ' whatever height the picker actually took.
        mDateTimeRight.Height = PanelHeight
        PanelHeight = mDateTimeRight.Height
        SetToolTipText()
        AddHandler mDateTimeRight.ValueChanged, AddressOf mTextBoxRight_TextChanged
        ResumeLayout(False)

    End Sub

    Public Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mDateTimeRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub


    ''' <summary>
    ''' An unchecked picker yields dtDate.UnknownDate instead of the date still shown, so callers
    ''' can tell an unset date apart.
    ''' </summary>
    Public ReadOnly Property Value(ByVal obj As dtDate) As DateTime
        Get
            If obj Is mTypeObject Then
                If mDateTimeRight.Checked Then
                    Return mDateTimeRight.Value
                Else
                    Return dtDate.UnknownDate
                End If
            End If
            MsgBox("epDate")
        End Get
    End Property


    ''' <summary>
    ''' The picker has no text selection, so reads give an empty string and writes are dropped.
    ''' </summary>
    Public Overrides Property SelectedText() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Private Sub SetToolTipText()
        ToolTipText = ""
    End Sub

    ''' <summary>
    ''' Change tracking compares the picked date, as dtDate.ToString gives it, with
    ''' mTypeObject.ToString, so picking the original value back clears the bold mark.
    ''' </summary>
    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = ""
        mDateTimeRight.BackColor = ep.ValidColour.Value
        HasChanged = True
        mDateTimeRight.Font = ep.BoldFont
        If mTypeObject.ToString = New dtDate(Value(mTypeObject)).ToString Then
            HasChanged = False
            S = ""
            mDateTimeRight.Font = ep.NormalFont
        End If
        Status = S
    End Sub

    Private Sub epDate_Reset() Handles Me.Reset
        mDateTimeRight.Text = mTypeObject.ToString
        mDateTimeRight.Font = ep.NormalFont
    End Sub

End Class
