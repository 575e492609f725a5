Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports System.IO

Public Class DeviceInfo

    Public Enum eThresholdOperator
        Disabled
        Match
    End Enum

    Public Enum eInputState
        Low
        High
    End Enum

    <Flags()> _
    Public Enum eInputBit
        Bit0
        Bit1
        Bit2
        Bit3
    End Enum

    Public Connection As String = "COM1"
    Public Description As String = "Description"
    Public ScaleFactor As Double = 1.0
    Public ThresholdOperator As eThresholdOperator = eThresholdOperator.Disabled
    Public Threshold As Double = 0.0
    Public PulseWidth As UInteger = 1
    Public AutoStartLogging As Boolean = False
    Public StartLoggingOnInputBit As eInputBit = eInputBit.Bit0
    Public StartLoggingOnInputState As eInputState = eInputState.Low
    Public AutoStopLogging As Boolean = False
    Public StopLoggingOnInputBit As eInputBit = eInputBit.Bit0
    Public StopLoggingOnInputState As eInputState = eInputState.Low
    Public PrimaryAxis As Boolean = False

End Class

<XmlRoot(ElementName:="DeviceSettings", DataType:="string", IsNullable:=True)> _
Public Class DeviceSettings

    'Private data
    Private mFileName As String = "Settings.xml"

    'Public data which just gets serialized directly
    Public LogFileName As String = "Logfile.txt"
    Public SamplesToCollect As Long = 1000
    Public Overwrite As Boolean = True
    Public AutoSave As Boolean = True
    Public Devices() As DeviceInfo

    'Allow the user to set the filename
    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal value As String)
            mFileName = value
        End Set
    End Property

    'Get the device info for the desired device (for reading parameters)
    Public Function GetDeviceInfo(ByVal connection As String) As DeviceInfo

        Dim i As Int32
        Dim di As DeviceInfo = Nothing

        'Look for the device with the matching connection
        If Not (Devices Is Nothing) Then
            For i = 0 To Devices.Length - 1
                ' Only the first device with this connection is returned. Nothing comes back when
                ' Devices is empty or there is no match.
                If (Devices(i).Connection = connection) Then
                    di = Devices(i)
                    Exit For
                End If
            Next i
        End If

        Return di

    End Function

    Public Sub Add(ByVal devInfo As DeviceInfo)

        'If the array isn't defined yet, then, define it
        If (Devices Is Nothing) Then
            ReDim Devices(0)
        Else
            ' The new upper bound equals the old length, so the array grows by one. For example, 3
            ' devices give Devices(3), which holds 4 slots, and the new device goes in the last
            ' one.
            ReDim Preserve Devices(Devices.Length)
        End If

        'Add it to the array
        Devices(Devices.Length - 1) = devInfo

    End Sub


    'Reads the XML file from disk, using the mFileName property as the filename
    Public Function Read() As DeviceSettings
        Return Read(mFileName)
    End Function

    Public Function Read(ByVal filename As String) As DeviceSettings

        Dim ds As DeviceSettings

        'If the file doesnt exist, then, we do nothing
        If Not (File.Exists(filename)) Then
            ' A missing file, like any failure below, returns Nothing and leaves this object's
            ' values unchanged.
            Return Nothing
        End If

        'Try to read in the file
        Try

            'Create the serializer and the file stream
            Dim xs As New XmlSerializer(GetType(DeviceSettings))
            Using r As New FileStream(filename, FileMode.Open)

                'Deserialize the DeviceSettings object from disk
                ds = CType(xs.Deserialize(r), DeviceSettings)

                'Close the stream
                r.Close()
            End Using

            'Copy all public values to that we return
            Devices = ds.Devices
            ' FileName is a public read/write property, so it is saved in the XML. Reading
            ' sets it to the path just read, not to whatever was stored, so later saves go there.
            FileName = filename
            LogFileName = ds.LogFileName
            Overwrite = ds.Overwrite
            SamplesToCollect = ds.SamplesToCollect
            AutoSave = ds.AutoSave

            'Return the object
            Return Me

        Catch ex As Exception

            'If we failed, then blow away the object to send back and say we failed
            Return Nothing


        End Try

    End Function

    'Writes this object to disk, using the settings from the fileName property
    Public Function Write() As Boolean
        ' The result tells the caller whether the save failed.
        Return Write(mFileName, Me)
    End Function


    'Writes settings to the specified file
    Public Function Write(ByVal filename As String, ByVal settings As DeviceSettings) As Boolean

        Dim OK As Boolean = False

        'Write the doc to disk
        Try

            'Serialize and save
            Dim xs As New XmlSerializer(GetType(DeviceSettings))
            ' Any existing file at this path is overwritten.
            Dim w As New StreamWriter(filename)
            xs.Serialize(w, settings)
            w.Close()

            OK = True

        Catch ex As Exception

        End Try

        Return (OK)

    End Function

End Class
