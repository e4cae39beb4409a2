Imports System.IO.Ports
Imports IxroLix.Framework.RS232
Imports Xunit

Public Class RS232PortTests

    <Fact>
    Public Sub ConnectToMissingPortRaisesPortClosedAndStaysClosed()
        ' Connecting to COM250, the port name the hardware tests also use, fails and is reported
        ' by one PortClosed event rather than an exception.
        Using Port As New RS232Port
            Dim Closed As Integer = 0
            AddHandler Port.PortClosed, Sub(s, e) Closed += 1
            Port.Connect(New RS232PortParameters(1200, "COM250", False, False, StopBits.One, 8, Handshake.None, Parity.None))
            Assert.Equal(1, Closed)
            Assert.False(Port.IsOpen)
            ' Only a Nothing parameter set throws; a port that cannot be opened does not.
            Assert.Throws(Of ArgumentNullException)(Sub() Port.Connect(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub SendDataOnClosedPortSendsNothingAndThrowsOnlyForNothing()
        Using Port As New RS232Port
            ' On a port that was never opened, each overload returns without error. Only a Nothing
            ' byte or char array throws; the string overload is not tried with Nothing.
            Port.SendData(New Byte() {1, 2})
            Port.SendData("AB".ToCharArray)
            Port.SendData("AB")
            Assert.Throws(Of ArgumentNullException)(Sub() Port.SendData(CType(Nothing, Byte())))
            Assert.Throws(Of ArgumentNullException)(Sub() Port.SendData(CType(Nothing, Char())))
        End Using
    End Sub

End Class
