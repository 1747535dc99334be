Imports System.Numerics

Namespace aye
Partial Friend Class aWe

    ''' <summary>
    ''' Hash algorithms of wizRSA.SignHash; MD2, MD4 and MD5 carry their number in DigestInfo byte 13.
    ''' </summary>
    Friend Enum el0HACAw0TERCf30bC
        ''' <summary>
        ''' The DigestInfo byte-13 values are 2, 4 and 5 for MD2, MD4 and MD5, and None takes 0.
        ''' </summary>
        None = 0
        MD2 = 2
        MD4 = 4
        MD5 = 5
        SHA1 = 6
    End Enum

    ''' <summary>
    ''' Unsigned big integer for wizRSA, carried by System.Numerics.BigInteger; bytes are big-endian.
    ''' </summary>
    Partial Private Class age
        ''' <summary>
        ''' Holds the value and is never changed after construction, so every operator returns a new
        ''' age.
        ''' </summary>
        Private ReadOnly v As BigInteger

        Private Sub New(ByVal value As BigInteger)
            v = value
        End Sub

        Friend Sub New(ByVal bytes As Byte())
            ' Bytes are reversed into the little-endian order BigInteger reads, and a trailing
            ' zero byte is added so the value is never negative; e.g. {0xFF} reads as 255, not -1,
            ' and an empty array reads as zero.
            v = New BigInteger(Enumerable.Reverse(bytes).Concat({CByte(0)}).ToArray())
        End Sub

        Friend Function bxn() As Byte()
            ' Reversing makes the bytes big-endian, and SkipWhile drops leading zeros, including
            ' BigInteger's sign byte; e.g. 255 gives ToByteArray {0xFF,0x00}, reversed
            ' {0x00,0xFF}, result {0xFF}.
            Dim bytes As Byte() = Enumerable.Reverse(v.ToByteArray()).SkipWhile(Function(b) b = 0).ToArray()
            ' Zero strips to an empty array, so it is returned as the single byte {0}.
            Return If(bytes.Length = 0, New Byte() {0}, bytes)
        End Function

        ' Modular power: Me ^ exponent mod modulus.
        Friend Function bxs(ByVal exponent As age, ByVal modulus As age) As age
            ' BigInteger.ModPow throws on a zero modulus or a negative exponent.
            Return New age(BigInteger.ModPow(v, exponent.v, modulus.v))
        End Function

        Friend Function gcd(ByVal other As age) As age
            Return New age(BigInteger.GreatestCommonDivisor(v, other.v))
        End Function

        Friend Shared Function mRe(ByVal value As age, ByVal divisor As UInteger) As UInteger
            ' The result is the remainder, so it is smaller than divisor; e.g. 10 with divisor 3
            ' gives 1, and a zero divisor throws.
            Return CUInt(BigInteger.Remainder(value.v, divisor))
        End Function

        Public Shared Widening Operator CType(ByVal value As Long) As age
            Return New age(New BigInteger(value))
        End Operator

        Public Shared Operator *(ByVal a As age, ByVal b As age) As age
            Return New age(a.v * b.v)
        End Operator

        Public Shared Operator -(ByVal a As age, ByVal b As age) As age
            Return New age(a.v - b.v)
        End Operator

        Public Shared Operator Mod(ByVal a As age, ByVal b As UInteger) As UInteger
            ' Returns a plain UInteger rather than an age, through mRe.
            Return mRe(a, b)
        End Operator

        Public Shared Operator =(ByVal a As age, ByVal b As age) As Boolean
            Return a.v = b.v
        End Operator

        Public Shared Operator <>(ByVal a As age, ByVal b As age) As Boolean
            Return a.v <> b.v
        End Operator

        Public Shared Operator >=(ByVal a As age, ByVal b As age) As Boolean
            Return a.v >= b.v
        End Operator

        Public Shared Operator <=(ByVal a As age, ByVal b As age) As Boolean
            Return a.v <= b.v
        End Operator

        ''' <summary>
        ''' Multiplies modulo a fixed modulus.
        ''' </summary>
        Friend NotInheritable Class a2e
            Private ReadOnly modulus As age

            Friend Sub New(ByVal modulus As age)
                Me.modulus = modulus
            End Sub

            Friend Function mpe(ByVal a As age, ByVal b As age) As age
                ' Forms the full product first and then reduces it, so the result is always below
                ' modulus for non-negative inputs; e.g. 7*5 mod 6 gives 35 mod 6 = 5.
                Return New age(BigInteger.Remainder(a.v * b.v, modulus.v))
            End Function
        End Class
    End Class
End Class
End Namespace
