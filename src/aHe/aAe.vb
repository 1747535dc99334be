' Exposes a locked entry point that passes six Boolean flags to aye.aWe.O4e and returns its result
' as a String. Create holds aye.aWe.HWeLock while it calls InvokeCreate with its second through
' fourth flags reordered, then casts the Object result. The constructor and AnotherLicFunc both
' run aTe.axe.SLV0fFIsptsZtjvFft17.
Option Explicit On
Option Strict On

Imports System.Runtime.CompilerServices

Namespace aHe
	Partial Friend Class aAe
		<MethodImpl(MethodImplOptions.NoInlining)> _
		Public Shared Function Create(ByVal arg1 As Boolean, ByVal arg2 As Boolean, ByVal arg3 As Boolean, ByVal arg4 As Boolean, ByVal arg5 As Boolean, ByVal arg6 As Boolean) As String
			Dim result As String
			' HWeLock serializes every Create call.
			SyncLock aye.aWe.HWeLock
				' The order passed is arg1, arg3, arg4, arg2, so Create(a,b,c,d,e,f) reaches O4e
				' as (a,c,d,b,e,f). DirectCast throws InvalidCastException if O4e returns any
				' non-String object.
				result = DirectCast(InvokeCreate(arg1, arg3, arg4, arg2, arg5, arg6), String)
			End SyncLock
			Return result
		End Function

		<MethodImpl(MethodImplOptions.NoInlining)> _
		Public Sub New()
			MyBase.New()
			AnotherLicFunc()
			KH5e(Me)
		End Sub

		<MethodImpl(MethodImplOptions.NoInlining)> _
		Friend Shared Function InvokeCreate(ByVal arg1 As Boolean, ByVal arg2 As Boolean, ByVal arg3 As Boolean, ByVal arg4 As Boolean, ByVal arg5 As Boolean, ByVal arg6 As Boolean) As Object
			Return aye.aWe.O4e(arg1, arg2, arg3, arg4, arg5, arg6)
		End Function

		Friend Shared Function DesignJunkOuter() As Boolean
			Return True
		End Function

		Friend Shared Function DesignJunkGeneric() As Boolean
			Return False
		End Function

		<MethodImpl(MethodImplOptions.NoInlining)> _
		Friend Shared Sub AnotherLicFunc()
			aTe.axe.SLV0fFIsptsZtjvFft17()
		End Sub

	End Class
End Namespace
