' Stand-in for the instrument's IVI driver and the two-channel amplifier itself, simulation only:
' it holds just the members that src/Module1.vb calls and never talks to a real instrument.

Namespace Ivi.Driver.Interop

    Public Interface IIviDriver
        ReadOnly Property Utility As IIviDriverUtility
    End Interface

    Public Interface IIviDriverUtility
        Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String)
    End Interface

End Namespace

Namespace Agilent.Ag33502x.Interop

    Public Enum Ag33502xChannelPathEnum
        Ag33502xChannelPathDirect
        Ag33502xChannelPathAmplified
    End Enum

    Public Class Ag33502x
        Implements Ivi.Driver.Interop.IIviDriver, Ivi.Driver.Interop.IIviDriverUtility

        Public Property Initialized As Boolean
        Public ReadOnly Property Identity As New Ag33502xIdentity
        Public Property Channels As New Ag33502xChannels

        ' Options are comma-separated Name=Value pairs; only a simulated session can be opened here.
        Public Sub Initialize(ResourceName As String, IdQuery As Boolean, Reset As Boolean, OptionString As String)
            ' Unlike a real IVI driver, which opens the named resource when Simulate is not set,
            ' this stub throws in that case and ignores IdQuery.
            If Not OptionString.Replace(" ", "").Split(","c).Any(Function(o) o.Equals("Simulate=true", StringComparison.OrdinalIgnoreCase)) Then
                Throw New InvalidOperationException("The stand-in driver cannot reach an instrument at " & ResourceName & "; only Simulate=true is supported.")
            End If
            ' Reset leaves both channels on the direct path with the output off.
            If Reset Then Channels = New Ag33502xChannels
            Initialized = True
        End Sub

        Public Sub Close()
            Initialized = False
        End Sub

        Public ReadOnly Property Utility As Ivi.Driver.Interop.IIviDriverUtility Implements Ivi.Driver.Interop.IIviDriver.Utility
            Get
                Return Me
            End Get
        End Property

        ' The simulated instrument's error queue stays empty.
        Public Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String) Implements Ivi.Driver.Interop.IIviDriverUtility.ErrorQuery
            ErrorCode = 0
            ErrorMessage = "No error"
        End Sub

    End Class

    Public Class Ag33502xClass
        Inherits Ag33502x
    End Class

    Public Class Ag33502xIdentity
        ''' <summary>
        ''' A real driver reports these values from its own build and from the connected instrument,
        ''' while this stub returns fixed text.
        ''' </summary>
        Public ReadOnly Property Revision As String = "0.1 stand-in"
        Public ReadOnly Property Vendor As String = "Stand-in driver, no vendor"
        Public ReadOnly Property Description As String = "Stand-in driver for a two-channel amplifier, simulation only"
        Public ReadOnly Property InstrumentModel As String = "Simulated two-channel amplifier"
        Public ReadOnly Property InstrumentFirmwareRevision As String = "none (simulated)"
    End Class

    Public Class Ag33502xChannels
        Private ReadOnly Named As New Dictionary(Of String, Ag33502xChannel) From {{"Channel1", New Ag33502xChannel}, {"Channel2", New Ag33502xChannel}}

        Public Function Item(Name As String) As Ag33502xChannel
            If Not Named.ContainsKey(Name) Then Throw New ArgumentException("Unknown channel name: " & Name)
            Return Named(Name)
        End Function
    End Class

    Public Class Ag33502xChannel
        Public Property Path As Ag33502xChannelPathEnum
        Public Property OutputEnabled As Boolean
    End Class

End Namespace
