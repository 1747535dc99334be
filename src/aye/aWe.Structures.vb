' Declares nested helpers and interop layouts for aWe, a LicenseProvider. a9e takes values typed
' as Object, casts them to aWe.age, and applies comparison, conversion, modulo, mRe or a2e.mpe to
' them. The structures use sequential Ansi layout, so their fields marshal in declaration order.
' aYe embeds fixed-size strings and a byte array alongside several aFeBlock records, and each
' aFeBlock pairs a pointer and size with two aRe strings.
Option Explicit On
Option Strict On

Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace aye

	Partial Friend Class aWe
		Inherits LicenseProvider

		Partial Private Class age

			Partial Private NotInheritable Class a9e

				<MethodImpl(MethodImplOptions.NoInlining)> _
				Friend Shared Function Kgze(ByVal value As Object, ByVal operand As UInteger) As Boolean
					' DirectCast accepts only an aWe.age or Nothing; any other runtime type throws
					' InvalidCastException before the comparison runs.
					Return DirectCast(value, aWe.age) = operand
				End Function

				<MethodImpl(MethodImplOptions.NoInlining)> _
				Friend Shared Function KHNe(ByVal value As UInteger) As Object
					' This relies on a conversion from UInteger to aWe.age, and the result is
					' returned as Object.
					Return CType(value, aWe.age)
				End Function

				<MethodImpl(MethodImplOptions.NoInlining)> _
				Friend Shared Function KHKe(ByVal value As Object, ByVal operand As UInteger) As UInteger
					Return DirectCast(value, aWe.age) Mod operand
				End Function

				<MethodImpl(MethodImplOptions.NoInlining)> _
				Friend Shared Function KH4e(ByVal value As Object, ByVal operand As UInteger) As UInteger
					Return mRe(DirectCast(value, aWe.age), operand)
				End Function

				<MethodImpl(MethodImplOptions.NoInlining)> _
				Friend Shared Function KHwe(ByVal target As Object, ByVal first As Object, ByVal second As Object) As Object
					' target must be an aWe.age.a2e and both operands must be aWe.age, otherwise
					' the cast throws.
					Return DirectCast(target, aWe.age.a2e).mpe(DirectCast(first, aWe.age), DirectCast(second, aWe.age))
				End Function

			End Class

		End Class

		''' <summary>
		''' The parameter list matches LicenseProvider.GetLicense: context, type, instance and
		''' allowExceptions, returning a License.
		''' </summary>
		Private Delegate Function a4e(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License

		<GeneratedCode("wsdl", "2.0.50727.42")> _
		Friend Delegate Sub a7e(ByVal sender As Object, ByVal e As aWe.aKe)

		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
		Friend Structure aFeBlock
			Public Data As IntPtr
			Public Md5 As aWe.aRe
			Public Md5Copy As aWe.aRe
			Public Size As Integer
		End Structure

		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
		Friend Structure aRe
			''' <summary>
			''' ByValTStr with SizeConst 16 marshals MD5Str as an inline Ansi buffer of 16
			''' characters that includes the null terminator.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> _
			Public MD5Str As String
		End Structure

		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
		Friend Structure aYe
			Public ApplicationName As IntPtr, Checksum As Int32
			''' <summary>
			''' 260 and 132 are the inline Ansi character capacities of sLicenseFile and
			''' sDeploymentKey, each counting its terminator.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
			Public sLicenseFile As String
			<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=132)> _
			Public sDeploymentKey As String
			Public lExpirationDate As UInt32
			''' <summary>
			''' ByValArray with SizeConst 8 marshals abOrderNo as exactly eight inline bytes.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Public abOrderNo As Byte()
			Public nTrial As Int32
			Public lSplitSize As UInt32, lMaxValue As UInt32, lCompLen As IntPtr
			Public Md5OrderNo As aWe.aFeBlock, Md5RegnoBinder As aWe.aFeBlock, Md5AppVersion As aWe.aFeBlock, bTrialValue As Boolean, Md5PluginInfo As aWe.aFeBlock, Md5OrderNoBinaries As aWe.aFeBlock, nSplitStart As Integer, nSplitEnd As Integer
		End Structure
	End Class
End Namespace
