#Region " Option "

Option Explicit On 

#End Region

#Region " Imports "

Imports System
Imports System.Windows.Forms

#End Region

Namespace TemplateController

#Region " Controller Class "

	Public Class Controller

#Region " Class Member Declarations "

#Region " Events "

        ''' <summary>
        ''' Raised when the current page's IsValid check fails on Next, with the page index and its
        ''' ErrorMessage; the page stays where it is.
        ''' </summary>
        Public Event ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String)
        Public Event ClickFinish()
        ''' <summary>
        ''' Passed ByRef so a handler can set Cancel to True and keep the form open, both from the
        ''' Cancel button and from any other close of the form.
        ''' </summary>
        Public Event ClickCancel(ByRef Cancel As Boolean)
        ''' <summary>
        ''' Raised with the index being left, before any decrement, so it also fires on the first
        ''' page where Back then does nothing.
        ''' </summary>
        Public Event ClickBack(ByVal Index As Integer)
        ''' <summary>
        ''' Raised with the index being left, only when moving forward to another page and never
        ''' when Next finishes; a handler that throws keeps the wizard on its page.
        ''' </summary>
        Public Event ClickNext(ByVal Index As Integer)
        ''' <summary>
        ''' Raised after the new page is shown and focused; exceptions from its handlers are
        ''' ignored.
        ''' </summary>
        Public Event ClickNextComplete(ByVal Index As Integer)

#End Region

#Region " Private "

        Private mCancelTemplate As Boolean = False
        Private mFinishTemplate As Boolean = False
        Private m_TemplateItems As TemplateItems
        ''' <summary>
        ''' Zero-based position in TemplateItems, counting skipped pages too, unlike the step number
        ''' shown in the title.
        ''' </summary>
        Private m_CurrentIndex As Int32 = 0
        Private m_Title As String = ""
        Private WithEvents m_BackButton As Button
        Private WithEvents m_CancelButton As Button
        Private WithEvents m_NextButton As Button
        Private WithEvents m_ContainerForm As Form
        ''' <summary>
        ''' {1} becomes the current step and {2} the total step count, both counted over pages that
        ''' are not skipped.
        ''' </summary>
        Private m_StepMask As String = "(Step {1} of {2})"
        Private m_ShowEndPageNow As Boolean = True
        ''' <summary>
        ''' Set while the Cancel button or Finish closes the form, so the Closing handler does not
        ''' raise ClickCancel a second time.
        ''' </summary>
        Private m_CancelButtonClicked As Boolean = False
        Private m_FinishButtonClicked As Boolean = False

#End Region

#Region " Public "

        ''' <summary>
        ''' Position given to each page control by SetTemplatePostion whenever a page is shown.
        ''' </summary>
        Public TemplateItemTop As Integer = 0
        Public TemplateItemLeft As Integer = 0
        ''' <summary>
        ''' When False, Next moves on without calling IsValid on the current page.
        ''' </summary>
        Public ValidationEnabled As Boolean = True
        ''' <summary>
        ''' These captions are Objects assigned to Button.Text, so any value that converts to a
        ''' String works.
        ''' </summary>
        Public NextButtonText As Object = "&Next >"
        Public BackButtonText As Object = "< &Back"
        Public CancelButtonText As Object = "&Cancel"
        Public FinishButtonText As Object = "&Finish"

#End Region

#End Region

#Region " Form Properties "

        Public Property StepMask() As String
            Get
                Return m_StepMask
            End Get
            Set(ByVal Value As String)
                m_StepMask = Value
                Try
                    ' Before ContainerForm and TemplateItems are set, SetTitle throws; the Try
                    ' lets the mask be set early and applied later by Start.
                    SetTitle()
                Catch
                End Try
            End Set
        End Property 'StepMask

        Public Property ShowEndPageNow() As Boolean
            Get
                Return m_ShowEndPageNow
            End Get
            Set(ByVal Value As Boolean)
                ' Replaces StepMask with one of the two built-in masks, so a custom mask must be
                ' set after this property; the title is not refreshed here.
                m_ShowEndPageNow = Value
                If m_ShowEndPageNow Then
                    m_StepMask = "(Step {1} of {2})"
                Else
                    m_StepMask = "(Step {1})"
                End If
            End Set
        End Property 'ShowEndPageNow

        Public Property Title() As String
            Get
                Return m_Title
            End Get
            Set(ByVal Value As String)
                m_Title = Value
                Try
                    SetTitle()
                Catch
                End Try
            End Set
        End Property 'Title

        Public ReadOnly Property CurrentIndex() As Int32
            Get
                Return m_CurrentIndex
            End Get
        End Property

#End Region

#Region " Template Properties "

        Public Property TemplateItems() As TemplateItems
            Get
                ' Created on first read, so callers can add pages without assigning a collection;
                ' the navigation code reads the field directly and needs this getter or the setter
                ' to have run first.
                If m_TemplateItems Is Nothing Then
                    m_TemplateItems = New TemplateItems
                End If
                Return Me.m_TemplateItems
            End Get
            Set(ByVal Value As TemplateItems)
                Me.m_TemplateItems = Value
            End Set
        End Property 'TemplateItems()

        Public Property BackButton() As Button
            Get
                Return m_BackButton
            End Get
            Set(ByVal Value As Button)
                m_BackButton = Value
            End Set
        End Property 'BackButton()

        Public Property CancelButton() As Button
            Get
                Return m_CancelButton
            End Get
            Set(ByVal Value As Button)
                m_CancelButton = Value
            End Set
        End Property 'CancelButton()

        Public Property NextButton() As Button
            Get
                Return m_NextButton
            End Get
            Set(ByVal Value As Button)
                m_NextButton = Value
            End Set
        End Property 'NextButton()
        Public Property ContainerForm() As Form
            Get
                Return m_ContainerForm
            End Get
            Set(ByVal Value As Form)
                m_ContainerForm = Value
            End Set
        End Property 'ContainerForm

#End Region

#Region " Event Procedures "

        Private Sub BackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_BackButton.Click
            ExecuteBack()
        End Sub 'BackButton_Click
        Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_NextButton.Click
            ExecuteNext()
        End Sub 'NextButton_Click
        Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
            ' Stays False unless a ClickCancel handler sets it, so with no handler the form
            ' closes.
            Dim Cancel As Boolean = False
            m_CancelButtonClicked = True
            RaiseEvent ClickCancel(Cancel)
            If Not Cancel Then
                ContainerForm.DialogResult = DialogResult.Cancel
                ContainerForm.Close()
            Else
                ContainerForm.DialogResult = DialogResult.None
                ' Cleared when the cancel is vetoed so that a later close by other means still
                ' asks through ClickCancel.
                m_CancelButtonClicked = False
            End If
        End Sub 'CancelButton_Click

#End Region

#Region " Core Methods "

        Private Function ExecuteBack()
            Dim SkipMe As Boolean
            Dim PreviousIndex As Int32 = m_CurrentIndex

            RaiseEvent ClickBack(m_CurrentIndex)
            ' Back on the first page leaves everything in place and returns early.
            m_CurrentIndex -= 1
            If m_CurrentIndex < 0 Then
                m_CurrentIndex = 0
                Return Nothing
            End If

            SkipMe = True
            While SkipMe
                Dim N As ITemplateItem
                Try
                    ' A page that does not implement ITemplateItem ends the loop and is shown as
                    ' is.
                    N = CType(m_TemplateItems(m_CurrentIndex), ITemplateItem)
                Catch
                    Exit While
                End Try
                If N.SkipMe Then
                    m_CurrentIndex -= 1
                    ' The walk stops at index 0, so the first page is shown even if it is marked
                    ' SkipMe. For example, from index 3 with pages 1 and 2 skipped, the index goes
                    ' 2, 1, 0 and stops there.
                    If m_CurrentIndex <= 0 Then
                        m_CurrentIndex = 0
                        SkipMe = False
                    End If
                Else
                    SkipMe = False
                End If
            End While

            ' Only the current page is ever a child of the form, so the old page is removed before
            ' the new one is added.
            m_ContainerForm.Controls.Remove(CType(m_TemplateItems(PreviousIndex), Control))
            m_ContainerForm.Controls.Add(CType(m_TemplateItems(m_CurrentIndex), Control))
            SetTemplatePostion()
            SetTitle()
            SetButtons()

            Try
                m_TemplateItems.Item(m_CurrentIndex).Focus()
            Catch
                ' Control Cannot Receive Focus
            End Try

        End Function 'ExecuteBack

        Private Function ExecuteNext()
            Dim SkipMe As Boolean
            Dim itm As ITemplateItem
            Dim PreviousIndex As Int32
            Dim ErrorMessage As String
            Try
                Dim _valid As Boolean = True
                ' Next is disabled and the wait cursor shown for the whole step; the Finally below
                ' restores both on every path, including Exit Try and Exit Function.
                NextButton.Enabled = False
                m_ContainerForm.Cursor = Cursors.WaitCursor
                Try
                    ' If the current entry is not an ITemplateItem the cast fails and validation
                    ' is skipped for it.
                    itm = CType(m_TemplateItems(m_CurrentIndex), ITemplateItem)
                Catch
                    _valid = False
                End Try
                If _valid AndAlso ValidationEnabled AndAlso Not itm.IsValid(ErrorMessage) Then
                    RaiseEvent ValidationFailed(m_CurrentIndex, ErrorMessage)
                    ' Leaves the step with the index unchanged; the Finally still re-enables Next.
                    Exit Try
                End If
                PreviousIndex = m_CurrentIndex

                m_CurrentIndex += 1
                ' Next on the last index finishes the wizard; the index is held at the last page
                ' first.
                If m_CurrentIndex >= m_TemplateItems.Count Then
                    m_CurrentIndex = m_TemplateItems.Count - 1
                    If Finish() Then Exit Function
                Else
                    Try
                        RaiseEvent ClickNext(PreviousIndex)
                    Catch
                        ' Restores the index before rethrowing so the outer Catch shows the
                        ' message with the wizard still on the old page.
                        m_CurrentIndex = PreviousIndex
                        Throw
                    End Try
                End If

                SkipMe = True
                While SkipMe
                    Try
                        itm = CType(m_TemplateItems(m_CurrentIndex), ITemplateItem)
                    Catch
                        Exit While
                    End Try
                    ' Skipped pages are stepped over forward. If every remaining page is skipped
                    ' the wizard finishes from the old page: with 4 pages at index 1 and pages 2
                    ' and 3 skipped, the index reaches 4, returns to 1 and Finish runs.
                    If itm.SkipMe Then
                        m_CurrentIndex += 1
                        If m_CurrentIndex >= m_TemplateItems.Count Then
                            m_CurrentIndex = PreviousIndex
                            If Finish() Then Exit Function
                            SkipMe = False
                        End If
                    Else
                        SkipMe = False
                    End If
                End While

                m_ContainerForm.Controls.Remove(m_TemplateItems(PreviousIndex))
                m_ContainerForm.Controls.Add(m_TemplateItems(m_CurrentIndex))
                SetTemplatePostion()
                SetTitle()
                SetButtons()

                Try
                    m_TemplateItems.Item(m_CurrentIndex).Focus()
                Catch
                    ' Control Cannot Receive Focus
                End Try

                Try
                    RaiseEvent ClickNextComplete(PreviousIndex)
                Catch
                End Try

                Exit Try
            Catch ex As Exception
                ' Errors from validation, ClickNext or page changes are shown in a message box
                ' instead of escaping to the button's Click.
                MsgBox(ex.Message)
            Finally
                NextButton.Enabled = True
                m_ContainerForm.Cursor = Cursors.Default
            End Try
        End Function 'ExecuteNext

        ''' <summary>
        ''' Raises ClickFinish and closes the form. An error from the handler is shown, the form stays
        ''' open and False is returned.
        ''' </summary>
        Private Function Finish() As Boolean
            ' Set before Close so the Closing handler skips ClickCancel; it is cleared again if
            ' ClickFinish throws so that a later close still asks.
            m_FinishButtonClicked = True
            Try
                RaiseEvent ClickFinish()
                m_ContainerForm.Close()
                Return True
            Catch ex As Exception
                m_FinishButtonClicked = False
                MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Public so callers can reposition the current page after changing TemplateItemTop or
        ''' TemplateItemLeft.
        ''' </summary>
        Public Function SetTemplatePostion()
            Try
                Dim TI As Integer
                ' IndexOf finds the page among the form's controls; if it is not there the index
                ' is -1, the indexer throws and the Catch ignores it.
                TI = m_ContainerForm.Controls.IndexOf(m_TemplateItems(m_CurrentIndex))
                m_ContainerForm.Controls(TI).Top = TemplateItemTop
                m_ContainerForm.Controls(TI).Left = TemplateItemLeft
            Catch
            End Try
        End Function 'SetTemplatePostion

#End Region

#Region " Private Methods "

        Private Sub SetButtonCaptions()
            Me.BackButton.Text = BackButtonText
            Me.NextButton.Text = NextButtonText
            Me.CancelButton.Text = CancelButtonText
        End Sub 'SetButtonCaptions

        Private Sub SetButtons()
            ' Back is hidden only at index 0, even when earlier pages exist but are all skipped.
            If m_CurrentIndex = 0 Then
                Me.BackButton.Visible = False
            Else
                Me.BackButton.Visible = True
            End If

            ' On the last index Next shows the Finish caption; trailing skipped pages are not
            ' considered, so Next may still finish from an earlier page as ExecuteNext does.
            If m_CurrentIndex >= (m_TemplateItems.Count - 1) Then
                Me.NextButton.Text = FinishButtonText
            Else
                Me.NextButton.Text = NextButtonText
            End If
        End Sub 'SetButtons

        Private Function CalculateTotalPageCount() As Int32
            Dim i As Int32
            For Each itm As Object In m_TemplateItems
                Try
                    ' SkipMe is read late-bound through Object; entries without it throw and are
                    ' counted as real pages in the Catch.
                    If CType(itm, Object).SkipMe = False Then
                        i += 1
                    End If
                Catch ex As Exception
                    ' Eat The Exception
                    i += 1
                End Try
            Next
            Return i
        End Function 'CalculateTotalPageCount

        ''' <summary>
        ''' Counts pages at positions 0 to m_CurrentIndex that are not skipped; with pages A, B
        ''' (skipped), C and index 2, the result is 2.
        ''' </summary>
        Private Function CalculateCurrentPage() As Int32
            Dim CurrentPageCount As Int32 = 0
            For Each itm As Object In m_TemplateItems
                Try
                    If CType(itm, Object).SkipMe = False And CurrentPageCount <= m_CurrentIndex Then
                        CalculateCurrentPage += 1
                    End If
                Catch ex As Exception
                    If CurrentPageCount <= m_CurrentIndex Then
                        CalculateCurrentPage += 1
                    Else
                        ' Once past the current index, a page without SkipMe ends the count early.
                        Exit For
                    End If
                End Try
                CurrentPageCount += 1
            Next
        End Function 'CalculateCurrentPage

        Private Sub SetTitle()
            Dim sTempStepmask As String = ""

            sTempStepmask = m_StepMask
            If m_ShowEndPageNow Then
                ' Every {1} is replaced, compared without case, while only the first {2} is
                ' replaced; with Title "Setup", index 0 and three unskipped pages the caption
                ' reads "Setup (Step 1 of 3)".
                sTempStepmask = Replace(sTempStepmask, "{1}", CalculateCurrentPage.ToString, 1, -1, CompareMethod.Text)
                sTempStepmask = Replace(sTempStepmask, "{2}", CalculateTotalPageCount.ToString, 1, 1, CompareMethod.Binary)
            Else
                sTempStepmask = Replace(sTempStepmask, "{1}", CalculateCurrentPage.ToString, 1, -1, CompareMethod.Text)
            End If
            ' A space is always placed between the title and the step text, even when the title is
            ' empty.
            m_ContainerForm.Text = m_Title & " " & sTempStepmask
        End Sub 'SetTitle

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Needs ContainerForm, the three buttons and TemplateItems set beforehand; shows the page
        ''' at CurrentIndex and blocks until the form closes.
        ''' </summary>
        Public Sub Start()
            SetButtonCaptions()

            ' Enter triggers Next and Escape triggers the Cancel button's Click handler.
            ContainerForm.AcceptButton = NextButton
            ContainerForm.CancelButton = CancelButton
            ' The Click handler asks and closes; Mono would close the modal form as soon as the button set its DialogResult.
            CancelButton.DialogResult = DialogResult.None
            m_ContainerForm.Controls.Add(CType(m_TemplateItems(m_CurrentIndex), Control))
            SetTemplatePostion()
            SetTitle()
            SetButtons()
            Try
                ' Errors escaping the modal loop are swallowed, so Start always returns normally.
                m_ContainerForm.ShowDialog()
            Catch
            End Try
        End Sub 'Start

#End Region

#Region " Form Methods "

        Private Sub m_ContainerForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_ContainerForm.Closing
            Dim Cancel As Boolean = False
            ' Closing the form any other way, such as from the title bar, asks through
            ' ClickCancel, and the handler's answer can keep the form open.
            If Not m_CancelButtonClicked And Not m_FinishButtonClicked Then
                RaiseEvent ClickCancel(Cancel)
            End If
            e.Cancel = Cancel
        End Sub 'm_ContainerForm_Closing

#End Region

#Region " Construction & Destruction "

        Public Sub New()
        End Sub 'New

        Public Sub New(ByVal Title As String)
            ' Goes through the property, so the title is stored now and shown once Start calls
            ' SetTitle.
            Me.Title = Title
        End Sub 'New

#End Region

#Region " Private Events "

        Private Sub m_ContainerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ContainerForm.Load
            ' The form is made visible before focusing, since Focus does nothing on a control that
            ' cannot yet receive focus.
            m_ContainerForm.Visible = True
            Try
                m_TemplateItems.Item(m_CurrentIndex).Focus()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Sub 'm_ContainerForm_Load

#End Region

	End Class 'Controller

#End Region

#Region " Extended Class - TemplateItems "

	''' <summary>
	''' Holds pages as plain Objects; Controller casts each entry to Control for display and to
	''' ITemplateItem for SkipMe and IsValid.
	''' </summary>
	Public Class TemplateItems : Inherits CollectionBase

		Public Sub Add(ByVal Item As Object)
			List.Add(Item)
		End Sub 'Add

		'Default Collection Property
		Default Public Property Item(ByVal Index As Int32) As Object
			Get
				Return List.Item(Index)
			End Get
			Set(ByVal Value As Object)
				List.Item(Index) = Value
			End Set
		End Property 'Item()

		Public Overloads ReadOnly Property TemplateItem(ByVal Index As Int32) As ITemplateItem
			Get
				' Throws InvalidCastException when the entry does not implement ITemplateItem.
				Return CType(List.Item(Index), ITemplateItem)
			End Get
		End Property 'TemplateItem()

	End Class 'TemplateItems

#End Region

End Namespace
