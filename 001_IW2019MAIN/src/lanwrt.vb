''' <summary>
''' Result codes of an import run, as kept in iwiBase_Import.m_ErrorCode.
''' </summary>
Friend Class lanwrt
  Friend Enum xfErrors
    xfErrNone = 0
    xfErrWarning = 1
    ''' <summary>
    ''' The import failed (an E1.. error was logged).
    ''' </summary>
    xfErrInitialise = 2
  End Enum
End Class
