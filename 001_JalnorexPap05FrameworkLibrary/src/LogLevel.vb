''' <summary>
''' ログレベル。Logger は level が設定値以下のときに書き込むので、重大なものほど小さい値です。
''' 同じ重さの別名は同じ値を持ちます。ClientConfiguration は app.config の名前を Enum.Parse します。
''' </summary>
Public Enum LogLevel
    Fatal = 0
    [Error] = 1
    ERR = 1
    ErrorLevel = 1
    ERROR_LEVEL = 1
    TraceError = 1
    STACKTRACE = 1
    Warning = 2
    Warn = 2
    Caution = 2
    Information = 3
    Normal = 3
    Mssg = 3
    Detail = 4
    Trace = 4
    Debug = 5
    Don_t_Know = 5
    Verbose = 6
End Enum
