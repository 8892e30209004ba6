''' <summary>
''' A job of the frequency test library run as the executive runs it (loaded from
''' DirTestLibrary, class by name, three-argument constructor, parameterless method, Dispose), in
''' Simulation mode, against a VNA answering on 127.0.0.1.
''' </summary>
Public Class FrequencyTestLibraryTests

    Private Const TEST_ID As Long = 31

    <Fact>
    Public Sub FreqRangeCheckTest_PassesWhenTheDutTakesEveryPointCount()
        Using vna As New FakeInstrument("Rendalor,MS46122B,1234,2.3.4", New Dictionary(Of String, String) From {
                {":SENSe:SWEep:POIN?", "201"},
                {":SENSe:FREQuency:STARt?", "300000"},
                {":SENSe:FREQuency:STOP?", "8000000000"},
                {":SYSTem:ERRor:NEXt?", "No Error"}})
            Using exec As New Executive(New Executive.Dut With {.Address = vna.Address})
                ' Y scale, ref level, ref position, IFBW, sweeps, power (-999: default)
                exec.AddTest(TEST_ID, "10,0,5,1000,1,-999", "S21")
                exec.AddTestPoints(TEST_ID, 201)

                Dim result As Integer = exec.Run("Rendalor.TestLibrary.BenchtopVNAFrequencyTestLibrary.dll",
                    "Rendalor.TestLibrary.BenchtopVNAFrequencyTestLibrary.Verification", "FreqRangeCheckTest", TEST_ID)

                Assert.True(result = -1, exec.Activity)   ' PASS
                Assert.Contains("Setting data points to 201", exec.Activity)
                Assert.Contains(vna.Received, Function(line) line.StartsWith(":SENSe:SWEep:POIN 201"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ReceiverCal_KeepsTheOldStampWhenTheCalibrationFails()
        Using station As New PowerRFAux.Tests.Station()
            station.Dut.Answers(":SENSe1:REC:CAL?") = Function(q) "1"   ' Fail
            ' points, ref pos, ref level, Y scale, IFBW, power, type, numerator, denominator, port, cal folder, cal file
            Dim test As Long = station.AddTest(TEST_ID, "", "", "", "201,5,0,10,1000,0,USR,B1,A1,PORT1,C:\Cal,Rcv.chx",
                                               "300,'kHz',8,'GHz','S21'", "Connect the receiver")

            Dim result As Integer = station.Invoke("Rendalor.TestLibrary.BenchtopVNAFrequencyTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAFrequencyTestLibrary.Calibration", "ReceiverCal", test)

            Assert.True(result = 0, station.Executive.ActivityText)   ' FAIL
            Assert.False(System.IO.File.Exists(System.IO.Path.Combine(station.Executive.DataFolder, "ReceiverCal_B1_A1_CalDate.txt")))
        End Using
    End Sub

End Class
