' Extender component that gives any control designer properties for required, type, range, pattern
' and custom-message checks, keeping each control's settings in htProvidedProperties. Setting
' Required or a custom message hooks the control's events, and GetAddControl hooks Paint on the
' control's parent; those handlers all funnel into ProcessError. ProcessError asks GetErrorMessage
' for the first failing rule, then shows it as the control's tooltip and marks the control with a
' red line drawn on its parent, or clears both. InvalidMessages and ValidationSummary run the same
' check over every registered control.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

<ProvideProperty("FieldTitle", GetType(Control)), _
 ProvideProperty("MinValue", GetType(Control)), _
 ProvideProperty("DataType", GetType(Control)), _
 ProvideProperty("MessageBox", GetType(Control)), _
 ProvideProperty("CustomMessage", GetType(Control)), _
 ProvideProperty("RegularExpression", GetType(Control)), _
 ProvideProperty("Required", GetType(Control)), _
 ProvideProperty("MaxValue", GetType(Control))> _
Public Class RequiredFieldValidator
#Region "Required Field Validator Class"
    Inherits Component
    Implements IExtenderProvider

#Region "Designer Generated"
    ''' <summary>
    ''' Holds each control's current error text; ProcessError compares against it to decide whether
    ''' a message box is new.
    ''' </summary>
    Friend WithEvents ttip As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' Adding itself to the container lets the form's component list dispose the validator with the
    ''' form.
    ''' </summary>
    Public Sub New(ByVal Container As IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub


    ''' <summary>
    ''' Disposing components also disposes ttip, which was created inside that container.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ttip = New System.Windows.Forms.ToolTip(Me.components)
    End Sub

#End Region

#Region "Setting up ExtenderProvider"

    ''' <summary>
    ''' Per-control settings; a fresh instance means String type, not required, and no pattern,
    ''' range, title or custom message.
    ''' </summary>
    Private Class ControlValidatorProvidedProperties
        Public DataType As DataTypeConstants
        Public RegularExpression As String = String.Empty
        Public MinValue As String = String.Empty
        Public MaxValue As String = String.Empty
        Public Required As Boolean = False
        Public FieldTitle As String = String.Empty
        Public CustomMessage As String = String.Empty
        Public ShowMessageBox As Boolean = False
        Friend IsActive As Boolean = False
    End Class

    ''' <summary>
    ''' Keyed by control; entries are created by GetAddControl and none is removed in this class, so
    ''' unhooked controls keep their settings.
    ''' </summary>
    Friend htProvidedProperties As New Hashtable
    ''' <summary>
    ''' Parents whose Paint is already hooked, so each parent is hooked once however many children
    ''' it has.
    ''' </summary>
    Friend htParentProperties As New Hashtable
    Friend myForm As Form


#End Region

    Private Sub FormValidatedHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim entry As DictionaryEntry
        For Each entry In htProvidedProperties
            If (CType(entry.Value, ControlValidatorProvidedProperties)).Required Then
                Dim prop As ControlValidatorProvidedProperties = CType(htProvidedProperties.Item(CType(entry.Key, Control)), ControlValidatorProvidedProperties)
                ProcessError(CType(entry.Key, Control))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The line is drawn straight onto the parent, so a repaint of the parent erases it; this
    ''' redraws it for each Required control. A control marked only by a custom message is not
    ''' redrawn here.
    ''' </summary>
    Private Sub FormPaintHandler(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim entry As DictionaryEntry
        For Each entry In htProvidedProperties
            If (CType(entry.Value, ControlValidatorProvidedProperties)).Required Then
                Dim prop As ControlValidatorProvidedProperties = CType(htProvidedProperties.Item(CType(entry.Key, Control)), ControlValidatorProvidedProperties)
                ProcessError(CType(entry.Key, Control))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hooked to TextChanged, EnabledChanged and VisibleChanged, so disabling or hiding a control
    ''' clears its mark and tooltip at once.
    ''' </summary>
    Private Sub TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If (Not (TypeOf sender Is Form) And Not (TypeOf sender Is UserControl)) Then
            Dim prop As ControlValidatorProvidedProperties = CType(htProvidedProperties(CType(sender, Control)), ControlValidatorProvidedProperties)
            ProcessError(CType(sender, Control))
        End If
    End Sub

    ''' <summary>
    ''' Layout of the parent is held off while the control is checked and its line redrawn.
    ''' </summary>
    Private Sub PaintHandler(ByVal sender As Object, ByVal e As PaintEventArgs)
        If (Not (TypeOf sender Is Form) And Not (TypeOf sender Is UserControl)) Then
            'Supressing the Layouting for processing + drawing
            CType(sender, Control).Parent.SuspendLayout()
            Dim prop As ControlValidatorProvidedProperties = CType(htProvidedProperties(CType(sender, Control)), ControlValidatorProvidedProperties)
            ProcessError(CType(sender, Control))
            CType(sender, Control).Parent.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' e.Cancel is left unset, so focus can always leave an invalid control; the check only updates
    ''' the mark and tooltip.
    ''' </summary>
    Private Sub ValidatingHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim ctrl As Control = CType(sender, Control)
        ProcessError(ctrl)
    End Sub

    Private Sub CheckOnKeystrokeHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim ctrl As Control = CType(sender, Control)
        ProcessError(ctrl)
    End Sub

    ''' <summary>
    ''' ctrl must already have an entry in htProvidedProperties, since prop and GetErrorMessage read
    ''' it; a disabled or hidden control is treated as valid.
    ''' </summary>
    Public Sub ProcessError(ByVal ctrl As Control)
        If (ctrl.Enabled And ctrl.Visible()) Then
            Dim prop As ControlValidatorProvidedProperties = CType(htProvidedProperties(ctrl), ControlValidatorProvidedProperties)
            Dim ToolTipString As String = GetErrorMessage(ctrl)
            If Not (ToolTipString.Length = 0) Then
                'There are problems with this entry
                draw(ctrl, False)
                Dim PreviousTip As String = ttip.GetToolTip(ctrl)
                ttip.SetToolTip(ctrl, ToolTipString)
                ' This runs on every key release, every text change and every parent repaint of a
                ' Required field, so the box opens only when the message differs from the one shown.
                If Not (prop.ShowMessageBox = False) AndAlso Not (PreviousTip = ToolTipString) Then
                    MessageBox.Show(ToolTipString, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                'Everything is OK with this Entry
                ttip.SetToolTip(ctrl, "")
                draw(ctrl, True)
            End If
        Else
            'Either this control is disabled or invisible.
            'Just clear the ToolTip with this behavior
            ttip.SetToolTip(ctrl, "")
            draw(ctrl, True)
        End If
    End Sub


    ''' <summary>
    ''' Draws a 2-pixel line on the parent along the control's bottom edge, in red for an error or
    ''' in the parent's BackColor to erase it. A control at (10, 20) sized 100 by 22 gets a line
    ''' from (10, 42) to (110, 42). Any exception, such as a control with no parent, is ignored and
    ''' nothing is drawn.
    ''' </summary>
    Private Sub draw(ByVal c As Control, ByVal DoReverse As Boolean)
        Try
            Dim g As Graphics = c.Parent.CreateGraphics
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.None
            Dim p As Pen
            If (DoReverse) Then
                p = New Pen(c.Parent.BackColor, 2.0!)
                g.DrawLine(p, c.Location.X, c.Location.Y + c.Size.Height, c.Location.X + c.Size.Width, c.Location.Y + c.Size.Height)
            Else
                p = New Pen(Color.Red, 2.0!)
                g.DrawLine(p, c.Location.X, c.Location.Y + c.Size.Height, c.Location.X + c.Size.Width, c.Location.Y + c.Size.Height)
            End If
            p.Dispose()
            g.Dispose()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Property Get/Set"

    ''' <summary>
    ''' Getters like this one return defaults for a control without settings and add no entry.
    ''' </summary>
    Public Function GetDataType(ByVal ctrl As Control) As DataTypeConstants
        If (htProvidedProperties.Contains(ctrl)) Then
            Return (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).DataType
        Else
            Return DataTypeConstants.String
        End If
    End Function

    ''' <summary>
    ''' GetAddControl creates the entry, so values set in the designer are kept even for controls
    ''' that are not Required.
    ''' </summary>
    Public Sub SetDataType(ByVal ctrl As Control, ByVal value As DataTypeConstants)
        If GetAddControl(ctrl, False) Is Nothing Then Exit Sub
        GetAddControl(ctrl, False).DataType = value
    End Sub

    Public Function GetRegularExpression(ByVal ctrl As Control) As String
        If (htProvidedProperties.Contains(ctrl)) Then
            Return (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).RegularExpression
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Nothing becomes an empty string so GetErrorMessage can test Length without a null check.
    ''' </summary>
    Public Sub SetRegularExpression(ByVal ctrl As Control, ByVal value As String)
        If (value Is Nothing) Then
            value = ""
        End If
        If GetAddControl(ctrl, False) Is Nothing Then Exit Sub
        GetAddControl(ctrl, False).RegularExpression = value
    End Sub

    Public Function GetMinValue(ByVal ctrl As Control) As String
        If (htProvidedProperties.Contains(ctrl)) Then
            Return (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).MinValue
        Else
            Return String.Empty
        End If
    End Function

    Public Sub SetMinValue(ByVal ctrl As Control, ByVal value As String)
        If (value Is Nothing) Then
            value = String.Empty
        End If
        If GetAddControl(ctrl, False) Is Nothing Then Exit Sub
        GetAddControl(ctrl, False).MinValue = value
    End Sub

    Public Function GetMaxValue(ByVal ctrl) As String
        If (htProvidedProperties.Contains(ctrl)) Then
            Return (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).MaxValue
        Else
            Return String.Empty
        End If
    End Function

    Public Sub SetMaxValue(ByVal ctrl As Control, ByVal value As String)
        If (value Is Nothing) Then
            value = String.Empty
        End If
        If GetAddControl(ctrl, False) Is Nothing Then Exit Sub
        GetAddControl(ctrl, False).MaxValue = value
    End Sub

    Public Function GetRequired(ByVal ctrl As Control) As Boolean
        Return (htProvidedProperties.Contains(ctrl) AndAlso (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).Required)
    End Function

#Region "Message Box"
    Public Sub SetMessageBox(ByVal ctrl As Control, ByVal value As Boolean)
        If GetAddControl(ctrl, False) Is Nothing Then Exit Sub
        GetAddControl(ctrl, False).ShowMessageBox = value
    End Sub
    ''' <summary>
    ''' Unlike the other getters, reading this one creates default settings for an unknown control.
    ''' </summary>
    Public Function GetMessageBox(ByVal ctrl As Control) As Boolean
        If GetAddControl(ctrl, False) Is Nothing Then Exit Function
        Return GetAddControl(ctrl, False).ShowMessageBox
    End Function
#End Region

#Region "Custom Message"
    ''' <summary>
    ''' An empty value leaves any stored message as it is. A non-empty one makes GetErrorMessage
    ''' report it for every enabled, visible control, so the control is hooked and marked red
    ''' straight away.
    ''' </summary>
    Public Sub SetCustomMessage(ByVal ctrl As Control, ByVal value As String)
        If (value Is Nothing) Then
            value = String.Empty
        End If
        If (Not (value = String.Empty)) Then
            If GetAddControl(ctrl, True) Is Nothing Then Exit Sub
            GetAddControl(ctrl, True).CustomMessage = value
            HookControl(ctrl)
            Me.draw(ctrl, False)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Removing first keeps repeated Required or CustomMessage settings from attaching the same
    ''' handlers twice; RemoveHandler matches a new delegate by target and method.
    ''' </summary>
    Private Sub HookControl(ByVal ctrl As Control)
        Try
            UnHookControl(ctrl)
            AddHandler ctrl.Validating, New CancelEventHandler(AddressOf Me.ValidatingHandler)
            AddHandler ctrl.KeyUp, New KeyEventHandler(AddressOf Me.CheckOnKeystrokeHandler)
            AddHandler ctrl.EnabledChanged, New EventHandler(AddressOf Me.TextChanged)
            AddHandler ctrl.VisibleChanged, New EventHandler(AddressOf Me.TextChanged)
            If TypeOf ctrl Is TextBox Then
                AddHandler CType(ctrl, TextBox).TextChanged, New EventHandler(AddressOf Me.TextChanged)
            ElseIf TypeOf ctrl Is ComboBox Then
                AddHandler CType(ctrl, ComboBox).TextChanged, New EventHandler(AddressOf Me.TextChanged)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnHookControl(ByVal ctrl As Control)
        Try
            RemoveHandler ctrl.Validating, New CancelEventHandler(AddressOf Me.ValidatingHandler)
            RemoveHandler ctrl.KeyUp, New KeyEventHandler(AddressOf Me.CheckOnKeystrokeHandler)
            RemoveHandler ctrl.EnabledChanged, New EventHandler(AddressOf Me.TextChanged)
            RemoveHandler ctrl.VisibleChanged, New EventHandler(AddressOf Me.TextChanged)
            If TypeOf ctrl Is TextBox Then
                RemoveHandler CType(ctrl, TextBox).TextChanged, New EventHandler(AddressOf Me.TextChanged)
            ElseIf TypeOf ctrl Is ComboBox Then
                RemoveHandler CType(ctrl, ComboBox).TextChanged, New EventHandler(AddressOf Me.TextChanged)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetCustomMessage(ByVal ctrl As Control) As String
        If (htProvidedProperties.Contains(ctrl)) Then
            Return (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).CustomMessage
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Turning Required off also unhooks the control, which removes the handlers a custom message
    ''' relied on as well.
    ''' </summary>
    Public Sub SetRequired(ByVal ctrl As Control, ByVal value As Boolean)
        If (value) Then
            HookControl(ctrl)
            If GetAddControl(ctrl, True) Is Nothing Then Exit Sub
            GetAddControl(ctrl, True).Required = value
        Else
            GetAddControl(ctrl, True).Required = value
            draw(ctrl, True)
            UnHookControl(ctrl)
        End If
    End Sub

    Public Function GetFieldTitle(ByVal ctrl As Control) As String
        If (htProvidedProperties.Contains(ctrl)) Then
            Return (CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)).FieldTitle
        Else
            Return String.Empty
        End If
    End Function

    Public Sub SetFieldTitle(ByVal ctrl As Control, ByVal value As String)
        If (value Is Nothing) Then
            value = String.Empty
        End If
        If GetAddControl(ctrl, False) Is Nothing Then Exit Sub
        GetAddControl(ctrl, False).FieldTitle = value
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure's text is returned: custom message, blank
    ''' text, type conversion, whole-number check, pattern, minimum, maximum. An empty result means
    ''' valid, including for disabled or hidden controls. For example, text "abc" with DataType
    ''' Int32 and title "Age" gives "Entry in Age can't be converted to type Int32".
    ''' </summary>
    Public Function GetErrorMessage(ByVal ctrl As Control) As String
        If (ctrl.Enabled And ctrl.Visible()) Then
            ' Static, so the array is built once per validator rather than on each call; it is
            ' indexed by the DataType value.
            Static SupportedTypes As Type() = New Type() {GetType(String), GetType(Byte), GetType(Short), GetType(Integer), GetType(Long), GetType(Single), GetType(Double), GetType(Decimal), GetType(DateTime)}
            Dim prop As ControlValidatorProvidedProperties = CType(htProvidedProperties.Item(ctrl), ControlValidatorProvidedProperties)
            Dim FieldTitle As String, InputText As String
            ' Without a title the message uses the control's Name.
            If (prop.FieldTitle = String.Empty) Then
                FieldTitle = ctrl.Name
            Else
                FieldTitle = prop.FieldTitle
            End If
            InputText = ctrl.Text
            If (prop.CustomMessage.Length > 0) Then
                Return (prop.CustomMessage)
            End If

            ' Whitespace-only text counts as empty, and blank text in a non-required control
            ' passes without the type, pattern or range checks.
            If InputText.Trim().Length = 0 Then
                If prop.Required Then
                    Return FieldTitle & " is required."
                End If
                Return String.Empty
            End If
            Dim currentType As Type = SupportedTypes(CInt(prop.DataType))
            Try
                Dim middleValue As Object = Convert.ChangeType(InputText, currentType)
                Select Case prop.DataType
                    Case DataTypeConstants.Byte, DataTypeConstants.Int16, DataTypeConstants.Int32, DataTypeConstants.Int64
                        If (CDec(InputText) <> CLng(InputText)) Then
                            Return "No fractional part is allowed in " & FieldTitle & ""
                        End If
                End Select
            Catch ex As Exception
                Return "Entry in " & FieldTitle & " can't be converted to type " & currentType.Name & ""
            End Try

            If prop.RegularExpression.Length > 0 Then
                ' The pattern is anchored at both ends, so it must match the whole text: "\d{3}"
                ' accepts "123" but rejects "1234".
                If Regex.IsMatch(InputText, "^" & prop.RegularExpression & "$") = False Then
                    Return "Entry in " & FieldTitle & " doesn't match expected format"
                End If
            End If

            If prop.MinValue.Length > 0 Then
                ' Both sides are converted to the chosen type before comparing, so with Int32 a
                ' minimum of "10" rejects "9" though "9" sorts after "10" as text. A bound that
                ' cannot convert throws out of this method, since it sits outside the Try.
                If (Convert.ChangeType(InputText, currentType) < Convert.ChangeType(prop.MinValue, currentType)) Then
                    Return "Entry in " & FieldTitle & " is lesser than the minimum or " & CStr(prop.MinValue)
                End If
            End If

            If prop.MaxValue.Length > 0 Then
                If (Convert.ChangeType(InputText, currentType) > Convert.ChangeType(prop.MaxValue, currentType)) Then
                    Return FieldTitle & " is greater than the maximum value of " & CStr(prop.MaxValue)
                End If
            End If
        End If
        Return String.Empty
    End Function
#End Region

#Region "Extender Provider Methods"
    ''' <summary>
    ''' CType throws for a non-control, which the Catch turns into False, so every Control and
    ''' nothing else is extended.
    ''' </summary>
    Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
        Try
            If TypeOf CType(extendee, Control) Is Control Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the control's settings, creating and storing defaults on first use. A control with
    ''' no parent at that moment gets its parent's Paint hooked once it is added to one.
    ''' </summary>
    Private Function GetAddControl(ByVal ctrl As Control, ByVal ShouldAdd As Boolean) As ControlValidatorProvidedProperties
        ' myForm is refreshed on every call while the control sits directly on a Form.
        If TypeOf ctrl.Parent Is System.Windows.Forms.Form Then myForm = CType(ctrl.Parent, System.Windows.Forms.Form)
        If (htProvidedProperties.Contains(ctrl)) Then
            Return htProvidedProperties.Item(ctrl)
        Else
            Dim cp As ControlValidatorProvidedProperties = New ControlValidatorProvidedProperties

            htProvidedProperties.Add(ctrl, cp)
            If ctrl.Parent Is Nothing Then AddHandler ctrl.ParentChanged, New EventHandler(AddressOf Me.ParentChangedHandler)
            If (Not (ctrl.Parent Is Nothing) AndAlso Not (htParentProperties.Contains(ctrl.Parent))) Then
                Dim parent As Control = ctrl.Parent
                ' Removing first keeps a Paint hook from being added twice to the same parent.
                RemoveHandler parent.Paint, New PaintEventHandler(AddressOf Me.FormPaintHandler)
                AddHandler parent.Paint, New PaintEventHandler(AddressOf FormPaintHandler)
                htParentProperties.Add(parent, cp)
            End If
            Return cp
        End If
    End Function

    ''' <summary>
    ''' Runs when a control registered without a parent is placed in one; the new parent's Paint is
    ''' hooked once, as in GetAddControl.
    ''' </summary>
    Private Sub ParentChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim parent As Control = CType(sender, Control).Parent
        If (Not (parent Is Nothing) AndAlso Not (htParentProperties.Contains(parent))) Then
            AddHandler parent.Paint, New PaintEventHandler(AddressOf FormPaintHandler)
            htParentProperties.Add(parent, htProvidedProperties(sender))
        End If
    End Sub

#End Region

#Region "getInvalidMessages"
    ''' <summary>
    ''' Messages come back ordered by TabIndex. Two invalid controls sharing a TabIndex, as controls
    ''' in different containers can, keep the order in which they are enumerated.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property InvalidMessages() As ArrayList
        Get
            ' Each key is TabIndex times the control count plus the control's enumeration position
            ' n, which counts every control and stays below the count, so keys never collide. With
            ' 3 controls, TabIndex 2 at position 1 gives 2*3+1 = 7, which sorts after any TabIndex
            ' 1 key (3 to 5).
            Dim slist As New SortedList
            Dim n As Long = 0
            For Each entry As Control In htProvidedProperties.Keys
                Dim ToolTipString As String = GetErrorMessage(entry)
                If Not (ToolTipString = String.Empty) Then
                    'There are problems with this entry
                    slist.Add(CLng(entry.TabIndex) * htProvidedProperties.Count + n, ToolTipString)
                End If
                n += 1
            Next
            Dim List As New ArrayList
            For Each entry As Object In slist.Values
                Dim s As String = CType(entry, String)
                List.Add(s)
            Next
            Return List
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property ValidationSummary() As String
        Get
            ' Starts as Nothing, so with no messages the result is Nothing; otherwise each message
            ' gets " - " in front and they are joined by CRLF, e.g. " - A" & CRLF & " - B".
            Dim SummaryString As String
            For Each msg As Object In InvalidMessages
                Dim s As String = CType(msg, String)
                If (Len(s) > 0) Then
                    If (Len(SummaryString) > 0) Then SummaryString = SummaryString & vbCrLf
                    SummaryString = SummaryString & " - " & s
                End If
            Next
            Return SummaryString
        End Get
    End Property

#End Region
End Class

' The types a control's text is checked against; each value is the position of its type in
' GetErrorMessage's SupportedTypes array.
Public Enum DataTypeConstants
    [String]
    [Byte]
    Int16
    Int32
    Int64
    [Single]
    [Double]
    [Decimal]
    DateTime
End Enum
