' Groups other features into a named set that has its own alignment name but no position or
' normal. GetDmisDefine lists each member's nominal string after FEAT/PATERN, and Clone creates a
' new set around the same list object, so adding or removing members through one set changes the
' other.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle sets of point features
	''' </summary>
	Public Class SetFeature
		Inherits Features.BaseFeature

		Private _alignmentName As String
		Private ReadOnly _featureList As List(Of Features.BaseFeature)


		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, features As List(Of Features.BaseFeature))
			MyBase.New(name, arm, definedMeasured)
			Me._alignmentName = alignment
			Me._featureList = features

		End Sub

		Public Property AlignmentName() As String
			Get
				Return _alignmentName
			End Get
			Set(value As String)
				_alignmentName = value
			End Set
		End Property

		Public ReadOnly Property Features() As List(Of Features.BaseFeature)
			Get
				Return _featureList
			End Get
		End Property

		Public Overrides ReadOnly Property IsPointFeature() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property IsLinearFeature() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/PATERN")
			' Members are written in list order, each preceded by a comma; an empty list gives
			' just F(name)=FEAT/PATERN and a newline.
			For Each f As Features.BaseFeature In _featureList
				dmi.Append(",")
				dmi.Append(f.GetDmisNomString())
			Next
			dmi.Append(Environment.NewLine)
			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New SetFeature(Name, AlignmentName, Arm, DefinedMeasured, Me.Features)
		End Function

	End Class
End Namespace
