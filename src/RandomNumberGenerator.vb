''' <summary>
''' GetInt32 as newer frameworks have it, which net48 lacks. It draws from the cryptographic
''' generator and rejects the values past the last whole multiple of the range, so each result in
''' fromInclusive to toExclusive - 1 is equally likely.
''' </summary>
Public Class RandomNumberGenerator
    Private Shared ReadOnly generator As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()

    Public Shared Function GetInt32(fromInclusive As Integer, toExclusive As Integer) As Integer
        Dim zakres As UInteger = CUInt(toExclusive - fromInclusive)
        Dim bajty(3) As Byte
        Dim wartosc As UInteger
        Do
            SyncLock generator
                generator.GetBytes(bajty)
            End SyncLock
            wartosc = BitConverter.ToUInt32(bajty, 0)
        Loop While wartosc >= UInteger.MaxValue - UInteger.MaxValue Mod zakres
        Return fromInclusive + CInt(wartosc Mod zakres)
    End Function
End Class
