''' <summary>One PDF file found by the folder scan, with its check result and what was done to it.</summary>
Public Class clsFILECOL
    Public Enum eCORRUPTCODE
        UNKNOWN
        OK
        CORRUPT
        POSSIBLY_CORRUP
        PWD_PROTECTED
        NOT_FOUND
    End Enum

    Public Enum eSTATUS
        NOACTION
        MOVED
        DELETED
    End Enum

    Public sFILE As String
    Public bREAD As Boolean
    Public IsFileCorrupt As eCORRUPTCODE
    Public fSTATUS As eSTATUS

    Public Sub New(ByVal file As String, ByVal read As Boolean, ByVal code As eCORRUPTCODE, ByVal status As eSTATUS)
        sFILE = file
        bREAD = read
        IsFileCorrupt = code
        fSTATUS = status
    End Sub
End Class
