' Keeps wizard steps keyed by Key and navigates a tree of them, since an IStep can hold its own
' Children collection. Next and previous searches walk this level forward or in reverse, recurse
' into each Children collection, and carry a Found flag meaning the reference step has been
' passed. A nested collection that lacks the reference throws StepNotFoundException, which the
' parent swallows before moving on. An IStep must be Enabled, and with NavigatableOnly also
' navigatable; non-IStep items are always accepted.
Imports System.Collections.ObjectModel

Public Class WizardSteps
	Inherits KeyedCollection(Of String, IWizardStep)
	Implements ISteps

	''' <summary>
	''' Keys come from the step itself, so adding two steps with the same Key makes KeyedCollection
	''' throw.
	''' </summary>
	Protected Overrides Function GetKeyForItem(ByVal item As IWizardStep) As String
		Return item.Key
	End Function

	''' <summary>
	''' Forward order is depth-first with a parent before its children. For example, with A(children
	''' A1, A2), B and SearchStep A, A is matched first, then A's children are searched with
	''' Nothing, so A1 is returned before B.
	''' </summary>
	Protected Function GetNextEnabledStep(ByVal SearchStep As IWizardStep, ByVal Found As Boolean, ByVal NavigatableOnly As Boolean) As IWizardStep
		For Each item As IWizardStep In Me
			If Found Then
				If TypeOf item Is IStep Then
					With DirectCast(item, IStep)
						If .Enabled Then
							If Not NavigatableOnly OrElse .Navigatable Then
								Return item
							End If
						End If
					End With
				Else
					Return item
				End If
			Else
				If SearchStep Is item Then
					Found = True
				End If
			End If
			If TypeOf item Is IStep Then
				With DirectCast(item, IStep)
					If .Children IsNot Nothing Then
						Try
							' Passing Nothing makes the child collection return its first
							' acceptable step; otherwise it searches for SearchStep inside. A
							' Nothing result means the reference was found or passed but nothing
							' followed, so the search continues here with Found set.
							Dim si As IWizardStep = .Children.GetNextStep(CType(IIf(Found, Nothing, SearchStep), IWizardStep), NavigatableOnly)
							If si Is Nothing Then
								Found = True
							Else
								Return si
							End If
						Catch ex As StepNotFoundException
						End Try
					End If
				End With
			End If
		Next
		' Throwing rather than returning Nothing lets an enclosing call tell "reference not here"
		' apart from "no later step".
		If Found = False Then
			Throw New StepNotFoundException
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Mirrors GetNextEnabledStep but only reports whether a step exists; the final Nothing
	''' converts to False.
	''' </summary>
	Protected Function NextEnabledStepExists(ByVal SearchStep As IWizardStep, ByVal Found As Boolean, ByVal NavigatableOnly As Boolean) As Boolean
		For Each item As IWizardStep In Me
			If Found Then
				If TypeOf item Is IStep Then
					With DirectCast(item, IStep)
						If .Enabled Then
							If Not NavigatableOnly OrElse .Navigatable Then
								Return True
							End If
						End If
					End With
				Else
					Return True
				End If
			Else
				If SearchStep Is item Then
					Found = True
				End If
			End If
			If TypeOf item Is IStep Then
				With DirectCast(item, IStep)
					If .Children IsNot Nothing Then
						Try
							If .Children.NextStepExists(CType(IIf(Found, Nothing, SearchStep), IWizardStep), NavigatableOnly) = True Then
								Return True
							Else
								Found = True
							End If
						Catch ex As StepNotFoundException
						End Try
					End If
				End With
			End If
		Next
		If Found = False Then
			Throw New StepNotFoundException
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Reverse order visits an item's children before the item, so the step before a parent's first
	''' child is the parent itself.
	''' </summary>
	Protected Function GetPreviousEnabledStep(ByVal SearchStep As IWizardStep, ByVal Found As Boolean, ByVal NavigatableOnly As Boolean) As IWizardStep
		For Index As Integer = Count - 1 To 0 Step -1
			Dim item = Me(Index)
			If TypeOf item Is IStep Then
				With DirectCast(item, Renvetro.Wizard.IStep)
					If .Children IsNot Nothing Then
						Try
							Dim si As IWizardStep = .Children.GetPreviousStep(CType(IIf(Found, Nothing, SearchStep), IWizardStep), NavigatableOnly)
							If si Is Nothing Then
								Found = True
							Else
								Return si
							End If
						Catch ex As StepNotFoundException
						End Try
					End If
				End With
			End If
			If Found Then
				If TypeOf item Is IStep Then
					With DirectCast(item, IStep)
						If .Enabled Then
							' Under NavigatableOnly, an enabled step is accepted if it and all its
							' ancestors are navigatable, or if the reference step's chain is not.
							If Not NavigatableOnly OrElse NavigatableFamily(item) OrElse Not NavigatableFamily(SearchStep) Then
								Return item
							End If
						End If
					End With
				Else
					Return item
				End If
			Else
				If SearchStep Is item Then
					Found = True
				End If
			End If
		Next
		If Found = False Then
			Throw New StepNotFoundException
		Else
			Return Nothing
		End If
	End Function

	Protected Function PreviousEnabledStepExists(ByVal SearchStep As IWizardStep, ByVal Found As Boolean, ByVal NavigatableOnly As Boolean) As Boolean
		For Index As Integer = Count - 1 To 0 Step -1
			Dim item = Me(Index)
			If TypeOf item Is IStep Then
				With DirectCast(item, IStep)
					If .Children IsNot Nothing Then
						Try
							If .Children.PreviousStepExists(CType(IIf(Found, Nothing, SearchStep), IWizardStep), NavigatableOnly) = True Then
								Return True
							Else
								Found = True
							End If
						Catch ex As StepNotFoundException
						End Try
					End If
				End With
			End If
			If Found Then
				If TypeOf item Is IStep Then
					With DirectCast(item, IStep)
						If .Enabled Then
							If Not NavigatableOnly OrElse NavigatableFamily(item) OrElse Not NavigatableFamily(SearchStep) Then
								Return True
							End If
						End If
					End With
				Else
					Return True
				End If
			Else
				If SearchStep Is item Then
					Found = True
				End If
			End If
		Next
		If Found = False Then
			Throw New StepNotFoundException
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Recurses up Parent: an IStep counts only when it and every ancestor are Navigatable, so a
	''' navigatable child under a non-navigatable parent gives False.
	''' </summary>
	Private Function NavigatableFamily(ByVal WizardStep As IWizardStep) As Boolean
		If TypeOf WizardStep Is IStep Then
			Dim CurrentStep = DirectCast(WizardStep, IStep)
			If CurrentStep.Parent Is Nothing Then
				Return CurrentStep.Navigatable
			Else
				If CurrentStep.Navigatable = False Then
					Return False
				Else
					Return NavigatableFamily(CurrentStep.Parent)
				End If
			End If
		Else
			Return True
		End If
	End Function

	Public Overridable Function GetNextStep(ByVal RelativeStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As IWizardStep Implements ISteps.GetNextStep
		' A Nothing RelativeStep starts with Found set, so the first acceptable step in the whole
		' tree is returned.
		Return GetNextEnabledStep(RelativeStep, RelativeStep Is Nothing, NavigatableOnly)
	End Function

	Public Overridable Function GetPreviousStep(ByVal RelativeStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As IWizardStep Implements ISteps.GetPreviousStep
		Return GetPreviousEnabledStep(RelativeStep, RelativeStep Is Nothing, NavigatableOnly)
	End Function

	Public Function NextStepExists(ByVal CurrentStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As Boolean Implements ISteps.NextStepExists
		Return NextEnabledStepExists(CurrentStep, CurrentStep Is Nothing, NavigatableOnly)
	End Function

	Public Function PreviousStepExists(ByVal CurrentStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As Boolean Implements ISteps.PreviousStepExists
		Return PreviousEnabledStepExists(CurrentStep, CurrentStep Is Nothing, NavigatableOnly)
	End Function

	''' <summary>
	''' Checks this level's keys first, then each Children collection depth-first, returning Nothing
	''' if no level has the key.
	''' </summary>
	Public Function GetStep(ByVal Key As String) As IWizardStep Implements ISteps.GetStep
		If Contains(Key) Then
			Return Me(Key)
		Else
			For Each item As IWizardStep In Me
				If TypeOf item Is IStep Then
					With DirectCast(item, IStep)
						If .Children IsNot Nothing Then
							Dim Result As IWizardStep = .Children.GetStep(Key)
							If Result IsNot Nothing Then
								Return Result
							End If
						End If
					End With
				End If
			Next
			Return Nothing
		End If
	End Function
End Class
