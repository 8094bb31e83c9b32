' Stand-in for the BASS audio library's .NET wrapper (Un4seen.Bass), which no registry serves.
' Sound output is a device: this stand-in plays silently.
Imports System.Runtime.InteropServices

Namespace Un4seen.Bass
    Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 0
    End Enum
    <Flags()> Public Enum BASSFlag
        BASS_DEFAULT = 0
        BASS_SAMPLE_FLOAT = 256
    End Enum
    Public Enum BASSData
        BASS_DATA_FFT2048 = &H80000003
    End Enum
    Public Enum BASSActive
        BASS_ACTIVE_STOPPED = 0
        BASS_ACTIVE_PLAYING = 1
    End Enum
    Public Enum BASSError
        BASS_OK = 0
        BASS_ERROR_FILEFORM = 41
        BASS_ERROR_HANDLE = 5
    End Enum

    Public Class BASS_FILEPROCS
    End Class

    Public NotInheritable Class BassNet
        Public Shared Sub Registration(ByVal eMail As String, ByVal registrationKey As String)
        End Sub
    End Class

    Public NotInheritable Class Utils
        Public Shared Function FixTimespan(ByVal seconds As Double, ByVal format As String) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public NotInheritable Class Bass
        Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As BASSInit, ByVal win As IntPtr) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_Start() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_Stop() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_StreamCreateFile(ByVal memory As IntPtr, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_StreamFree(ByVal handle As Integer) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelPlay(ByVal handle As Integer, ByVal restart As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelStop(ByVal handle As Integer) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelIsActive(ByVal handle As Integer) As BASSActive
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelGetLength(ByVal handle As Integer) As Long
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelGetPosition(ByVal handle As Integer) As Long
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelSetPosition(ByVal handle As Integer, ByVal pos As Long) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelSetPosition(ByVal handle As Integer, ByVal seconds As Double) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelBytes2Seconds(ByVal handle As Integer, ByVal pos As Long) As Double
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ChannelGetData(ByVal handle As Integer, ByVal buffer As Single(), ByVal length As Integer) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_ErrorGetCode() As BASSError
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Aac
    Public NotInheritable Class BassAac
        Public Shared Function BASS_AAC_StreamCreateFile(ByVal memory As IntPtr, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_AAC_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Ac3
    Public NotInheritable Class BassAc3
        Public Shared Function BASS_AC3_StreamCreateFile(ByVal memory As IntPtr, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function BASS_AC3_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Wma
    Public NotInheritable Class BassWma
        Public Shared Function BASS_WMA_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Tags
    Public Class TAG_INFO
        Public album As String
        Public artist As String
        Public comment As String
        Public genre As String
        Public title As String
        Public track As String
        Public year As String
    End Class

    Public NotInheritable Class BassTags
        Public Shared Function BASS_TAG_GetFromFile(ByVal handle As Integer, ByVal tags As TAG_INFO) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
