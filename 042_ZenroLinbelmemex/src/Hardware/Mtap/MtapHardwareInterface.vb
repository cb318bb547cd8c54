' Reads an MTAP serial number through a late-bound object and treats any positive parsed value as
' a connected device.
Namespace Hardware.Mtap
    Public Class MtapHardwareInterface
        Private mciRunM As Object

        Public Sub New(mcirunmRef As Object)
            ' raw mcirunm needed to access the MTAP serial number
            mciRunM = mcirunmRef
        End Sub

        Public Function ReadHardwareMtapId() As Integer
            Dim mtapSerial As Integer = 0
            If mciRunM IsNot Nothing Then
                Debug.WriteLine("About to read MTAP Id...")
                ' MTapSerialNumber is resolved at run time on the Object reference, and TryParse
                ' leaves mtapSerial at 0 when the text is not a whole number.
                Integer.TryParse(mciRunM.MTapSerialNumber(), mtapSerial)
            Else
                Debug.WriteLine("MCIRunM is nothing, will not attempt to read MTAP ID")
            End If
            Return mtapSerial
        End Function

        Public Function isMtapConnected() As Boolean
            If ReadHardwareMtapId() > 0 Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
End Namespace
