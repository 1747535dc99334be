' Stand-in for the runtime of the protector that hid this program's strings and types.
' brq gives back the digits of the number it is asked for (a placeholder: it decodes nothing),
' bro gives the normal path of each call site, brt the location of an assembly, and the type
' token lookup resolves no hidden type.
Namespace aXe
    Public NotInheritable Class aVe
        Public Shared Function brq(ByVal id As Integer) As String
            Return id.ToString()
        End Function

        Public Shared Function bro(ByVal id As Integer) As Boolean
            ' 980 and 984 open the history files; 988, 1000 and 1352 guard early exits.
            Select Case id
                Case 980, 984
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        Public Shared Function brt(ByVal assembly As Object) As String
            Return CType(assembly, System.Reflection.Assembly).Location
        End Function
    End Class
End Namespace

Namespace aTe
    Public NotInheritable Class axe
        Public Shared Sub SLV0fFIsptsZtjvFft17()
        End Sub
    End Class
End Namespace

Namespace aOe
    Public NotInheritable Class are
        Public Shared Function e53w34m968awCm9P85taUZe(ByVal token As Integer) As RuntimeTypeHandle
            Return New RuntimeTypeHandle()
        End Function
    End Class
End Namespace
