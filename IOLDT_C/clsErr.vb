''' <summary>
''' Result codes of the file checks, such as CheckCRC; NoError is zero.
''' </summary>
Public Class clsErr
    Public Enum Code
        NoError = 0
        FileNotFound
        CRCError
        XMLContentError
        UnknownIOLinkRevision
        IncorrectExternalTextLanguage
        UpdateRequired
    End Enum
End Class
