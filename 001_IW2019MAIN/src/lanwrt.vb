''' <summary>
''' The result code of an import run, as kept in iwiBase_Import.m_ErrorCode, that general.vb
''' tests for.
''' </summary>
Friend Class lanwrt
  Friend Enum xfErrors
    ''' <summary>
    ''' The import failed (an E1.. error was logged).
    ''' </summary>
    xfErrInitialise = 2
  End Enum
End Class
