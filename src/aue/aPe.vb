' Defines aPe, an attribute that can be applied more than once to assemblies, types, members,
' parameters and delegates. It carries three Boolean settings, each exposed as a read-write
' property over a private field. Construction first runs aTe.axe.SLV0fFIsptsZtjvFft17 through
' CalledProcedureTriggeredByDesignJunk, then sets all three settings to True, and only then passes
' the instance to KHLe. Named arguments in an attribute usage are applied after the constructor,
' so they override those True defaults.
Option Explicit On
Option Strict On

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace aue
	<AttributeUsage(AttributeTargets.Assembly Or AttributeTargets.Class Or AttributeTargets.Struct Or AttributeTargets.Enum Or AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Field Or AttributeTargets.Event Or AttributeTargets.Interface Or AttributeTargets.Parameter Or AttributeTargets.Delegate, AllowMultiple:=True, Inherited:=False), ComVisible(True)> _
	Partial Friend NotInheritable Class aPe
		Inherits Attribute

		''' <summary>
		''' These are the backing fields for the three properties; the constructor sets each one to
		''' True, so an instance never keeps the Boolean default False.
		''' </summary>
		Private m_StripAfterObfuscation As Boolean
		Private m_Exclude As Boolean
		Private m_ApplyToMembers As Boolean

		Public Property StripAfterObfuscation As Boolean
			<MethodImpl(MethodImplOptions.NoInlining)> _
			Get
				Return m_StripAfterObfuscation
			End Get
			<MethodImpl(MethodImplOptions.NoInlining)> _
			Set(ByVal value As Boolean)
				m_StripAfterObfuscation = value
			End Set
		End Property

		Public Property Exclude As Boolean
			<MethodImpl(MethodImplOptions.NoInlining)> _
			Get
				Return Me.m_Exclude
			End Get
			<MethodImpl(MethodImplOptions.NoInlining)> _
			Set(ByVal value As Boolean)
				Me.m_Exclude = value
			End Set
		End Property

		Public Property ApplyToMembers As Boolean
			<MethodImpl(MethodImplOptions.NoInlining)> _
			Get
				Return Me.m_ApplyToMembers
			End Get
			<MethodImpl(MethodImplOptions.NoInlining)> _
			Set(ByVal value As Boolean)
				Me.m_ApplyToMembers = value
			End Set
		End Property

		<MethodImpl(MethodImplOptions.NoInlining)> _
		Public Sub New()
			MyBase.New()
			CalledProcedureTriggeredByDesignJunk()
			m_StripAfterObfuscation = True
			Me.m_Exclude = True
			Me.m_ApplyToMembers = True
			KHLe(Me)
		End Sub

		''' <summary>
		''' DesignJunkCheck and DesignJunkCheckground return the constants True and False and read
		''' no state.
		''' </summary>
		Friend Shared Function DesignJunkCheck() As Boolean
			Return True
		End Function

		Friend Shared Function DesignJunkCheckground() As Boolean
			Return False
		End Function

		<MethodImpl(MethodImplOptions.NoInlining)> _
		Friend Shared Sub CalledProcedureTriggeredByDesignJunk()
			aTe.axe.SLV0fFIsptsZtjvFft17()
		End Sub

	End Class
End Namespace
