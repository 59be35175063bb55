Partial Public Class epNumeric

    ''' <summary>
    ''' Integer-mode limits only. Left at Integer.MinValue or Integer.MaxValue, a limit counts as
    ''' unset and SetToolTipText leaves it out of the tip.
    ''' </summary>
    Private mMax As Integer 'High limit for validation
    Private mMin As Integer 'Low limit for validation
    ''' <summary>
    ''' Real-mode limits shared by the Single and Double constructors. Single limits are widened
    ''' into these Double fields.
    ''' </summary>
    Private mRealMax As Double 'High limit for validation
    Private mRealMin As Double 'Low limit for validation
    ''' <summary>
    ''' Chooses which limit pair and which conversion TextChanged uses, and which sentinel values
    ''' SetToolTipText treats as unset.
    ''' </summary>
    Private Enum RealType
        mInteger
        mSingle
        mDouble
    End Enum
    ''' <summary>
    ''' Set once by whichever constructor runs, before the text box exists.
    ''' </summary>
    Private mRealType As RealType
    '-----------------------------------------------------------------------------------
    'Standard initialiser (left label, type object holding the initial value, Expanded text, minval maxval)
    '-----------------------------------------------------------------------------------
    Sub New(ByVal Label As String, ByRef obj As dtInteger, ByVal Desc As String, _
                               Optional ByVal MinVal As Integer = Integer.MinValue, Optional ByVal MaxVal As Integer = Integer.MaxValue) 'limits
        ' The label is indented by two spaces before the base panel gets it.
        MyBase.New("  " & Label, obj, Desc)
        Me.InitializeComponent()
        mMax = MaxVal
        mMin = MinVal

        mRealType = RealType.mInteger

        ' mTextBoxRight is a WithEvents field, so the Text assignment on the next line raises
        ' TextChanged. That handler reads the limits and mRealType, which is why they must be set
        ' first.
        mTextBoxRight = New DragDropTextBox
        mTextBoxRight.Text = obj.ToString
        Init()
    End Sub
    Sub New(ByVal Label As String, ByRef obj As dtSingle, ByVal Desc As String, _
                               Optional ByVal MinVal As Single = Single.MinValue, Optional ByVal MaxVal As Single = Single.MaxValue) 'limits
        MyBase.New("  " & Label, obj, Desc)
        Me.InitializeComponent()
        ' The default Single.MinValue widens exactly, so SetToolTipText's comparison with
        ' Single.MinValue still recognises it as unset.
        mRealMax = MaxVal
        mRealMin = MinVal
        mRealType = RealType.mSingle

        mTextBoxRight = New DragDropTextBox
        mTextBoxRight.Text = obj.ToString
        Init()
    End Sub
    Sub New(ByVal Label As String, ByRef obj As dtDouble, ByVal Desc As String, _
                               Optional ByVal MinVal As Double = Double.MinValue, Optional ByVal MaxVal As Double = Double.MaxValue) 'limits
        MyBase.New("  " & Label, obj, Desc)
        Me.InitializeComponent()
        mRealMax = MaxVal
        mRealMin = MinVal
        mRealType = RealType.mDouble
        mTextBoxRight = New DragDropTextBox
        mTextBoxRight.Text = obj.ToString
        Init()
    End Sub

    '-----------------------------------------------------------------------------------
    ' Declaration chunk for all constructors 
    '-----------------------------------------------------------------------------------
    Private Sub Init()
        ' Shared layout for all three constructors. SetToolTipText comes last because it reads the
        ' limits the constructor stored.
        mTextBoxRight.Dock = DockStyle.Top

        mTextBoxRight.Font = ep.NormalFont
        mTextBoxRight.BorderStyle = BorderStyle.None
        ' AutoSize is turned off so that the fixed 18-pixel height takes effect; PanelHeight then
        ' copies that height.
        mTextBoxRight.AutoSize = False
        mTextBoxRight.AllowDrop = True
        mTextBoxRight.Height = 18
        mTextBoxRight.ScrollBars = RichTextBoxScrollBars.None
        PanelHeight = mTextBoxRight.Height
        PanelRight.Controls.Add(mTextBoxRight)
        SetToolTipText()

    End Sub
    '---------------------------------------------------------------------------
    Shadows Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        ' NoEndTrans skips the base transaction. The font still returns to normal, clearing the
        ' bold that TextChanged sets for edited text.
        If Not NoEndTrans Then MyBase.EndTransaction()
        mTextBoxRight.Font = ep.NormalFont
    End Sub
    '-----------------------------------------------------------------------------------
    'The (read only) value property of the object, held in the text box
    '-----------------------------------------------------------------------------------
    Default Shadows ReadOnly Property Value(ByVal obj As dtInteger) As Integer
        Get
            ' This is a reference check, so only the object the panel was built with gets a value.
            ' Any other object shows a message box, and the property returns the type's default,
            ' 0.
            If obj Is mTypeObject Then  ' Comparing the value type objects so make sure your receiving type is byref! 
                Try
                    ' The string converts implicitly to Integer. Text that cannot convert is
                    ' caught and re-raised as a VB error numbered vbObjectError + 512.
                    Return mTextBoxRight.Text
                Catch
                    Err.Raise(vbObjectError + 512, "Editpanel", "Integer is not valid")
                End Try
            Else
                MsgBox("epNumeric")
            End If
        End Get
    End Property
    Default Shadows ReadOnly Property Value(ByVal obj As dtSingle) As Single
        Get
            If obj Is mTypeObject Then  ' Comparing the value type objects so make sure your receiving type is byref! 
                Try
                    Return mTextBoxRight.Text
                Catch
                    Err.Raise(vbObjectError + 512, "Editpanel", "Single is not valid")
                End Try
            Else
                MsgBox("epNumeric")
            End If
        End Get
    End Property
    Default Shadows ReadOnly Property Value(ByVal obj As dtDouble) As Double
        Get
            If obj Is mTypeObject Then   ' Comparing the value type objects so make sure your receiving type is byref! 
                Try

                    Return mTextBoxRight.Text
                Catch
                    Err.Raise(vbObjectError + 512, "Editpanel", "Double is not valid")
                End Try
            Else
                MsgBox("epNumeric")
            End If
        End Get
    End Property

    '-----------------------------------------------------------------------------------
    'Pass on Selectedtext property from text box (used for draggable icons)
    '-----------------------------------------------------------------------------------
    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            mTextBoxRight.SelectedText = Value
            Dim Args As System.EventArgs
            Dim CancelArgs As New System.ComponentModel.CancelEventArgs
            Args = New System.EventArgs
            Me.OnValidating(CancelArgs)
            If CancelArgs.Cancel Then Return
            Me.OnValidated(Args)
        End Set
    End Property
    '-----------------------------------------------------------------------------------
    ' Setup the tooltip
    '-----------------------------------------------------------------------------------
    Private Sub SetToolTipText()
        ' Tip stays Nothing when neither limit is set, so no tooltip shows. Example: MinVal 0
        ' alone gives "Limits", a new line, then "Min Value 0", because Str puts a leading space
        ' before non-negative numbers.
        Dim Tip As String
        'set tip for minmax values
        Select Case mRealType
            Case RealType.mInteger
                If mMin <> Integer.MinValue Or mMax <> Integer.MaxValue Then
                    Tip = "Limits"
                    If mMin <> Integer.MinValue Then Tip &= vbCrLf & "Min Value" & Str(mMin)
                    If mMax <> Integer.MaxValue Then Tip &= vbCrLf & "Max Value" & Str(mMax)
                End If

            Case RealType.mDouble
                If mRealMin <> Double.MinValue Or mRealMax <> Double.MaxValue Then
                    Tip = "Limits"
                    If mRealMin <> Double.MinValue Then Tip &= vbCrLf & "Min Value" & Str(mRealMin)
                    If mRealMax <> Double.MaxValue Then Tip &= vbCrLf & "Max Value" & Str(mRealMax)
                End If
            Case RealType.mSingle
                ' mRealMin is a Double and is compared with the widened Single sentinels.
                If mRealMin <> Single.MinValue Or mRealMax <> Single.MaxValue Then
                    Tip = "Limits"
                    If mRealMin <> Single.MinValue Then Tip &= vbCrLf & "Min Value" & Str(mRealMin)
                    If mRealMax <> Single.MaxValue Then Tip &= vbCrLf & "Max Value" & Str(mRealMax)
                End If

        End Select

        ToolTipText = Tip
    End Sub
    '-----------------------------------------------------------------------------------
    'Validation of the textbox. 
    'From mTextBox to Value
    ' Note : the textbox is the end of the inheritance chain by abstraction, not implementation
    '-----------------------------------------------------------------------------------
    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mTextBoxRight.TextChanged
        Dim Tempival As Integer
        Dim Tempdval As Double
        Dim Temptip As String = ""
        ' The input is first assumed valid. A failed conversion in either Case jumps to the Catch,
        ' which marks it invalid.
        Try
            'Entire string will be parsed so assume true
            mTextBoxRight.BackColor = ep.ValidColour.Value
            Invalid = False

            Select Case mRealType
                Case RealType.mInteger
                    ' This uses the same implicit conversion as Value, so decimal text is rounded
                    ' rather than rejected. Example: "12.7" becomes 13 and is checked against the
                    ' limits as 13.
                    Tempival = mTextBoxRight.Text
                    If (Tempival > mMax) Or (Tempival < mMin) Then
                        mTextBoxRight.BackColor = ep.InvalidColour.Value
                        Temptip = "Value must lie between" & Str(mMin) & " and" & Str(mMax)
                        Invalid = True
                    End If
                Case RealType.mSingle, RealType.mDouble
                    ' Single and Double both parse as Double and are checked against the Double
                    ' limit fields.
                    Tempdval = mTextBoxRight.Text
                    If (Tempdval > mRealMax) Or (Tempdval < mRealMin) Then
                        mTextBoxRight.BackColor = ep.InvalidColour.Value
                        ' Example: limits 0 and 100 give "Value must lie between 0 and 100"; Str
                        ' supplies the spaces.
                        Temptip = "Value must lie between" & Str(mRealMin) & " and" & Str(mRealMax)
                        Invalid = True
                    End If
            End Select

        Catch
            ' Empty text also lands here, because an empty string does not convert to a number.
            Temptip = "Value (" & Trim(mTextBoxRight.Text) & ") cannot be converted to a number"
            mTextBoxRight.BackColor = ep.InvalidColour.Value
            Invalid = True
        End Try

        ' Any edit is first marked as changed and shown in bold.
        HasChanged = True
        mTextBoxRight.Font = ep.BoldFont

        ' The test compares text, not numbers. With a stored value of 5, typing "05" stays marked
        ' as changed. Typing exactly the stored text clears the flag again, whether or not the
        ' value is valid.
        If mTypeObject.ToString = mTextBoxRight.Text Then
            HasChanged = False
            mTextBoxRight.Font = ep.NormalFont
        End If

        ' Indicate status, allows override for console
        Status = Temptip
    End Sub
    Private Sub epString_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Leaving the panel only drops the bold font; HasChanged and Invalid keep their values.
        mTextBoxRight.Font = ep.NormalFont
    End Sub
    Private Sub epString_Reset() Handles MyBase.Reset
        ' Setting Text re-runs TextChanged, which validates again and clears HasChanged because
        ' the text now equals the stored object's string form.
        mTextBoxRight.Text = mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub
End Class
