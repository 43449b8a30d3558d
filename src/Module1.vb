' Opens a simulated session on the instrument through its IVI-COM driver, prints the identity
' fields, sets Channel1 to the amplified path and Channel2 to the direct path with both outputs
' enabled, then drains the instrument error queue. Every step from initialization to the error
' readout sits in one Try block, so any exception there is printed and control still reaches the
' close step. The driver is closed only if it reports itself initialized, and the console then
' waits for Enter.
Imports Agilent.Ag33502x.Interop
Imports Ivi.Driver.Interop

Module Module1

    Sub Main()

        ' Declared outside the Try so the close step after End Try can still reach it.
        Dim driver As Ag33502x

        ' Create Driver object
        driver = New Agilent.Ag33502x.Interop.Ag33502xClass

        Try
            '-----------------------------------------------------------------------------
            '  Initialize - change the resource descriptor to fit your setup
            '-----------------------------------------------------------------------------
            '  Use Option string called Simulate=true
            '  to set the condition for simulation, ( remove it to turn OFF simulation )
            '-----------------------------------------------------------------------------
            driver.Initialize("TCPIP0::<ip or host name>::INSTR", True, True, _
                "QueryInstrStatus=true, Simulate=true")
            ' Reached only if Initialize did not throw; the two True arguments are the ID-query
            ' and reset flags of the IVI Initialize call.
            Console.WriteLine("  Driver Initialized")

            '--------------------------------------------------------------------------
            '  Identify
            '---------------------------------------------------------------------------
            Console.WriteLine("Revision:    {0}", driver.Identity.Revision)
            Console.WriteLine("Vendor:      {0}", driver.Identity.Vendor)
            Console.WriteLine("Description: {0}", driver.Identity.Description)
            Console.WriteLine("Model:       {0}", driver.Identity.InstrumentModel)
            Console.WriteLine("FirmwareRev: {0}", driver.Identity.InstrumentFirmwareRevision)
            Console.WriteLine()


            '--------------------------------------------------------------------------
            '  Function Repeated Capability in Collection.Item
            '---------------------------------------------------------------------------

            driver.Channels.Item("Channel1").Path = Ag33502xChannelPathEnum.Ag33502xChannelPathAmplified
            ' Each channel is looked up by its name string; Channel1 gets its routing first and
            ' then its output is switched on.
            driver.Channels.Item("Channel1").OutputEnabled = True

            Console.WriteLine("Amplified the signal.  New signal is available on Channel1")
            Console.WriteLine("")

            ' Channel2 uses the direct path, so the signal passes through without amplification.
            driver.Channels.Item("Channel2").Path = Ag33502xChannelPathEnum.Ag33502xChannelPathDirect
            driver.Channels.Item("Channel2").OutputEnabled = True

            Console.WriteLine("Passing through the signal.  Signal is available on Channel2")
            Console.WriteLine("")


            '--------------------------------------------------------------------------
            '  Independent Functions
            '---------------------------------------------------------------------------
            '           No Specific Instrument Drivers


            '--------------------------------------------------------------------------
            '  Read Instrument Error Queue
            '---------------------------------------------------------------------------
            ReadInstruemtError(driver)

        Catch excep As Exception

            Console.WriteLine()
            Console.WriteLine("Exception Error:")
            ' Only the message is printed, and execution falls through to the close step.
            Console.WriteLine("  " & excep.Message)

        End Try

        '--------------------------------------------------------------------------
        '  Close Driver
        '---------------------------------------------------------------------------
        If (driver.Initialized = True) Then
            ' Skips Close when Initialize failed and no session was opened.
            driver.Close()
            Console.WriteLine("  Driver Closed")

        End If

        Console.WriteLine()
        Console.Write("Done - Press Enter to Exit ")
        ' Holds the console window open until Enter is pressed.
        Console.ReadLine()
    End Sub


    '************************************************************************************
    '*  Read Instrument Error Queue
    '************************************************************************************
    Sub ReadInstruemtError(ByVal AgDrvr As Ivi.Driver.Interop.IIviDriver)
        ' Seeded with a nonzero value so the While test passes and ErrorQuery runs at least once.
        Dim errNum As Object = 999
        Dim errMsg As Object = Nothing

        Console.WriteLine()

        ' Each query removes one entry, so two queued errors print three lines, the last showing
        ' 0; the Object comparison is resolved at run time.
        While (errNum <> 0)
            AgDrvr.Utility.ErrorQuery(errNum, errMsg)
            Console.WriteLine("ErrorQuery: {0}, {1}", errNum, errMsg)
        End While

    End Sub

End Module
