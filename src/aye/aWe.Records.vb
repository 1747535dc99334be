Imports System.Globalization
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text

Namespace aye
Partial Friend Class aWe

    ''' <summary>
    ''' The stored usage record; kept as AES-encrypted text in the registry and in two files.
    ''' </summary>
    Friend Class ave
        Friend Bve As Date          ' latest time seen
        Friend BKe As Integer       ' days used
        Friend Bxe As Date          ' midnight the days were counted to
        Friend Bae As Integer       ' executions
        Friend Bhe As String = ""   ' licence key

        ' Of several copies, the one that saw the latest time wins.
        Friend ReadOnly Property B6e As Long
            Get
                Return Bve.Ticks
            End Get
        End Property

        Friend Sub BLe(ByVal text As String, ByVal key As Byte(), ByVal iv As Byte())
            Dim data As Byte() = Convert.FromBase64String(text)
            Using aes As New RijndaelManaged()
                ReadFields(Me, Encoding.Unicode.GetString(aes.CreateDecryptor(key, iv).TransformFinalBlock(data, 0, data.Length)))
            End Using
        End Sub

        Friend Function Bwe(ByVal key As Byte(), ByVal iv As Byte()) As String
            Dim data As Byte() = Encoding.Unicode.GetBytes(WriteFields(Me))
            Using aes As New RijndaelManaged()
                Return Convert.ToBase64String(aes.CreateEncryptor(key, iv).TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function
    End Class

    ''' <summary>
    ''' The licence definition, read from the payload of a verified licence.
    ''' </summary>
    Friend Class a6e
        Friend BQe As Boolean                   ' full version, else evaluation
        Friend Voe As Date                      ' expiration date (MinValue: none)
        Friend VUe As Integer                   ' days of use allowed (0: no limit)
        Friend Vee As Integer                   ' executions allowed (0: no limit)
        Friend VRe As Boolean, GraceTicks As Integer   ' expire on the GraceTicks-th counted tick
        Friend VYe As Boolean                   ' end the program on expiry
        Friend VGe As Boolean, VZe As String    ' expiry notice
        Friend Vxe As Boolean, V4e As String    ' date notice
        Friend Vve As Boolean, Vbe As String    ' days notice
        Friend V6e As Boolean, VFe As String    ' executions notice
        Friend FloatingServerUrl As String, FloatingTimeout As Integer, FloatingId As ULong
    End Class

    ''' <summary>
    ''' Where the record is stored, the placeholders of the licence's messages and the hardware ID.
    ''' </summary>
    Friend NotInheritable Class aUe
        Friend Const HZe As String = "Software\wizDeepClickEditor\"
        Friend Const HOe As String = "Software\Wow6432Node\wizDeepClickEditor\"
        Friend Shared ReadOnly H8e As String = IO.Path.DirectorySeparatorChar.ToString()
        ' HzeDate was Hze, which VB cannot tell from HZe.
        Friend Const HzeDate As String = "%ExpirationDate%", Ble As String = "%Now%",
            H1e As String = "%DaysUsed%", Hte As String = "%DaysLimit%", HEe As String = "%DaysLeft%",
            BWe As String = "%ExecutionsUsed%", BSe As String = "%ExecutionsLimit%", HQe As String = "%ExecutionsLeft%"

        Friend Shared ReadOnly Property Hde As String
            Get
                Return OFe()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Event data of the a7e delegate.
    ''' </summary>
    Friend Class aKe
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Licence-server client (was ate, which VB cannot tell from the namespace aTe): posts the
    ''' request to the server's URL and returns the reply.
    ''' </summary>
    Friend Class ateClient
        Private ReadOnly url As String

        Friend Sub New(ByVal url As String)
            Me.url = url
        End Sub

        Friend Function VVe(ByVal request As Byte()) As Byte()
            Using client As New Net.WebClient()
                Return client.UploadData(url, request)
            End Using
        End Function
    End Class

    ' Records are written as XML, one element per field.
    Private Shared Function WriteFields(ByVal record As Object) As String
        Return New XElement("record", record.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Select(Function(f) New XElement(f.Name, f.GetValue(record)))).ToString()
    End Function

    Private Shared Sub ReadFields(ByVal record As Object, ByVal xml As String)
        For Each element As XElement In XElement.Parse(xml).Elements()
            Dim field As FieldInfo = record.GetType().GetField(element.Name.LocalName, BindingFlags.Instance Or BindingFlags.NonPublic)
            field.SetValue(record, If(field.FieldType Is GetType(Date), CType(element, Date), Convert.ChangeType(element.Value, field.FieldType, CultureInfo.InvariantCulture)))
        Next
    End Sub
End Class
End Namespace
