' Defines aGe, a single-use, non-inherited attribute for classes and structures. Each construction
' runs aTe.axe.SLV0fFIsptsZtjvFft17, and its two shared functions return fixed Boolean constants.
Option Explicit On
Option Strict On

Imports System.Runtime.CompilerServices

Namespace a3e
	<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Struct, AllowMultiple:=False, Inherited:=False)> _
	Friend NotInheritable Class aGe
		Inherits Attribute

		<MethodImpl(MethodImplOptions.NoInlining)> _
		Public Sub New()
			MyBase.New()
			aTe.axe.SLV0fFIsptsZtjvFft17()
		End Sub

		Friend Shared Function DesignJunkCheck() As Boolean
			Return True
		End Function

		Friend Shared Function DesignJunkUncheck() As Boolean
			Return False
		End Function

	End Class
End Namespace
