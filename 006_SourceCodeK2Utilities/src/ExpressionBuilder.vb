' Builds a boolean filter string, in T-SQL WHERE syntax or LDAP prefix filter syntax, from a tree
' of items held in ExpressionObjects. Each collection holds one BoolOp item, comparison
' Expressions and nested ExpressionObjectsCollection blocks. Generate walks the tree recursively
' through GenerateFromObjects, which wraps each collection in parentheses and joins or prefixes
' its terms with operator text from GetBoolOpText. BuildMethod selects the syntax and is read on
' every call, so one tree can be rendered either way. For T-SQL, Generate then strips redundant
' doubled outer parentheses.
#Region " Imports "

Option Strict On
Option Explicit On

Imports System.Text

#End Region

Public Class ExpressionBuilder

#Region " Enums "

	Public Enum BoolOpEnum
		boAND
		boOR
		boNOT
	End Enum

	Public Enum ExpressionBuildMethodEnum
		TSQL
		LDAP
	End Enum

#End Region

#Region " Interfaces "

	Public Interface IBoolOp
		Property value() As BoolOpEnum
	End Interface

	Public Interface IExpression
		Property operand1() As String
		Property compOp() As String
		Property operand2() As String
	End Interface

#End Region

#Region " Public Members "

	Public BuildMethod As ExpressionBuildMethodEnum = ExpressionBuildMethodEnum.TSQL

#End Region

#Region " Classes "

	Public Class BoolOp
		Implements IBoolOp
		Private m_value As BoolOpEnum

		Public Sub New()
			' do nothing
		End Sub

		Public Sub New(ByVal value As BoolOpEnum)
			m_value = value
		End Sub

		Public Property value() As BoolOpEnum Implements IBoolOp.value
			Get
				value = m_value
			End Get
			Set(ByVal pvalue As BoolOpEnum)
				m_value = pvalue
			End Set
		End Property
	End Class

	''' <summary>
	''' The three parts are concatenated with no spaces added, so compOp must carry any spacing:
	''' ("a", " = ", "1") renders as a = 1 in T-SQL and (a = 1) in LDAP.
	''' </summary>
	Public Class Expression
		Implements IExpression
		Private m_compOp As String
		Private m_operand1 As String
		Private m_operand2 As String

		Public Sub New()
			' do nothing
		End Sub

		Public Sub New(ByVal operand1 As String, ByVal compOp As String, ByVal operand2 As String)
			m_operand1 = operand1
			m_operand2 = operand2
			m_compOp = compOp
		End Sub

		Public Property compOp() As String Implements IExpression.compOp
			Get
				compOp = m_compOp
			End Get
			Set(ByVal pcompOp As String)
				m_compOp = pcompOp
			End Set
		End Property


		Public Property operand1() As String Implements IExpression.operand1
			Get
				operand1 = m_operand1
			End Get
			Set(ByVal pOperand1 As String)
				m_operand1 = pOperand1
			End Set
		End Property


		Public Property operand2() As String Implements IExpression.operand2
			Get
				operand2 = m_operand2
			End Get
			Set(ByVal pOperand2 As String)
				m_operand2 = pOperand2
			End Set
		End Property
	End Class

	Public Class ExpressionObjectsCollection
		Inherits CollectionBase

		''' <summary>
		''' Items are not type checked here; GenerateFromObjects renders only IBoolOp, IExpression
		''' and ExpressionObjectsCollection items and passes over anything else.
		''' </summary>
		Public Sub Add(ByVal ExpressionObject As Object)
			' Expression as command, Or
			' BoolOp as bool op (AND, Or, NOT), Or
			' ExpressionsCollection as ( ) expression block
			List.Add(ExpressionObject)
		End Sub

		Default Public Property Item(ByVal index As Integer) As Object
			Get
				Return List.Item(index)
			End Get
			Set(ByVal Value As Object)
				List.Item(index) = Value
			End Set

		End Property

	End Class

#End Region

#Region " Public Methods "

	Public Sub New()
		' do nothing
	End Sub

	Public Sub New(ByVal tBuildMethod As ExpressionBuildMethodEnum)
		BuildMethod = tBuildMethod
	End Sub

	Private m_ExpressionObjectsCollection As ExpressionObjectsCollection
	''' <summary>
	''' Created on first access, but Generate reads the backing field directly, so items must have
	''' been added through this property before Generate is called.
	''' </summary>
	Public ReadOnly Property ExpressionObjects() As ExpressionObjectsCollection
		Get
			If m_ExpressionObjectsCollection Is Nothing Then
				m_ExpressionObjectsCollection = New ExpressionObjectsCollection
			End If
			Return m_ExpressionObjectsCollection
		End Get
	End Property

#End Region

#Region " Support Functions "

	''' <summary>
	''' Comparisons with GetBoolOpText(boNOT) elsewhere therefore match "!" in LDAP and "NOT" in
	''' T-SQL.
	''' </summary>
	Private Function GetBoolOpText(ByVal value As BoolOpEnum) As String
		If BuildMethod = ExpressionBuildMethodEnum.LDAP Then
			Select Case value
				Case BoolOpEnum.boAND
					Return "&"
				Case BoolOpEnum.boOR
					Return "|"
				Case BoolOpEnum.boNOT
					Return "!"
			End Select
		Else
			Select Case value
				Case BoolOpEnum.boAND
					Return "AND"
				Case BoolOpEnum.boOR
					Return "OR"
				Case BoolOpEnum.boNOT
					Return "NOT"
			End Select
		End If
	End Function

	''' <summary>
	''' True when the opening parenthesis at the start closes at the last character.
	''' </summary>
	Private Function OuterParensMatch(ByVal value As String) As Boolean
		' Depth rises on "(" and falls on ")"; the first return to zero is where the leading group
		' closes. If value does not start with "(", depth is zero after the first character, so
		' only a one-character string gives True, and an empty string gives False.
		Dim depth As Integer = 0
		For i As Integer = 0 To value.Length - 1
			If value(i) = "("c Then
				depth += 1
			ElseIf value(i) = ")"c Then
				depth -= 1
			End If
			If depth = 0 Then Return i = value.Length - 1
		Next
		Return False
	End Function

	Public Function Generate() As String
		Dim value As String = GenerateFromObjects(m_ExpressionObjectsCollection)
		If BuildMethod = ExpressionBuildMethodEnum.TSQL Then
			' Example: "((a=1 AND b=2))" has inner "(a=1 AND b=2)", which closes at its end, so
			' one pair is removed; "((a=1 AND b=2) OR (c=3))" has an inner group closing early, so
			' it is kept.
			While Left(value, 2) = "((" AndAlso Right(value, 2) = "))" AndAlso OuterParensMatch(Mid(value, 2, Len(value) - 2))
				value = Left(value, Len(value) - 1)
				value = Right(value, Len(value) - 1)
			End While
		End If
		Return value
	End Function

	Private Function GenerateFromObjects(ByVal pExpressionObjects As ExpressionObjectsCollection) As String
		Dim iIdx, intUBound As Integer
		Dim scratchSB As New StringBuilder
		Dim pBoolOp As IBoolOp
		Dim pExpression As IExpression
		Dim lexpressionCount As Integer = 0
		' Holds the operator of the last bool op item seen and starts empty, so the bool op item
		' must come before the terms it joins; being local, each nested collection needs its own.
		Dim boolOp As String = ""

		intUBound = pExpressionObjects.Count - 1

		For iIdx = 0 To intUBound
			Select Case True

			' CASE A bool op
				Case TypeOf (pExpressionObjects.Item(iIdx)) Is IBoolOp
					pBoolOp = CType(pExpressionObjects.Item(iIdx), IBoolOp)
					boolOp = GetBoolOpText(pBoolOp.value)

			' CASE an Expression
				Case TypeOf (pExpressionObjects.Item(iIdx)) Is IExpression
					lexpressionCount += 1
					pExpression = CType(pExpressionObjects.Item(iIdx), IExpression)
					If BuildMethod = ExpressionBuildMethodEnum.TSQL Then
						scratchSB.Append(pExpression.operand1)
						scratchSB.Append(pExpression.compOp)
						scratchSB.Append(pExpression.operand2)
						' intUBound is Count minus one, which equals the number of terms when the
						' collection holds exactly one bool op: [AND, a=1, b=2] gives intUBound 2,
						' so the separator follows term 1 but not term 2, giving a=1 AND b=2.
						If lexpressionCount < intUBound Then
							scratchSB.Append(" " & boolOp & " ")
						End If
					Else
						scratchSB.Append("(")
						scratchSB.Append(pExpression.operand1)
						scratchSB.Append(pExpression.compOp)
						scratchSB.Append(pExpression.operand2)
						scratchSB.Append(")")
					End If

			' CASE an "Objects (sub expression block)"
				Case TypeOf (pExpressionObjects.Item(iIdx)) Is ExpressionObjectsCollection
					lexpressionCount += 1
					scratchSB.Append(GenerateFromObjects(CType(pExpressionObjects.Item(iIdx), ExpressionObjectsCollection)))
					If BuildMethod = ExpressionBuildMethodEnum.TSQL And lexpressionCount < intUBound Then
						scratchSB.Append(" " & boolOp & " ")
					End If
			End Select

		Next
		If BuildMethod = ExpressionBuildMethodEnum.LDAP Then
			' A single LDAP term, unless negated, is left as "(x)" with no operator prefix.
			If lexpressionCount > 1 Or boolOp = GetBoolOpText(BoolOpEnum.boNOT) Then
				' Example: [AND, x=1, y=2] gives (&(x=1)(y=2)), and [NOT, x=1] gives (!(x=1)).
				scratchSB.Insert(0, "(" & boolOp)
				scratchSB.Append(")")
			End If
		Else
			' A lone negated term becomes "(NOT a=1)"; every other case is simply wrapped, as in
			' "(a=1 AND b=2)".
			If lexpressionCount = 1 And boolOp = GetBoolOpText(BoolOpEnum.boNOT) Then
				scratchSB.Insert(0, "(" & boolOp & " ")
			Else
				scratchSB.Insert(0, "(")
			End If
			scratchSB.Append(")")
		End If

		Return scratchSB.ToString
	End Function

#End Region

End Class
