''' <summary>
''' メッセージレベル。値はメッセージ画面のアイコン番号（0:エラー 1:注意 2:質問 3:情報）を兼ねる。
''' </summary>
Public Enum MessageLevel
    エラー = 0
    ワーニング = 1
    確認2択 = 2
    インフォメーション = 3
    確認3択 = 4
    警告 = 5
    警告2 = 6
End Enum

''' <summary>メッセージ画面の大きさ</summary>
Public Enum OutputSize
    ''' <summary>
    ''' Unspecified (0) is what a new MessageInfoData2 holds until OutputSize is set.
    ''' </summary>
    Unspecified = 0
    Small = 1
    Medium = 2
    Large = 3
    Normal = 4
    MSS = 5
End Enum

''' <summary>メッセージ画面の初期フォーカスボタン</summary>
Public Enum MessageButtonInitFocus
    ''' <summary>
    ''' OK and BTN_CANCEL are aliases; values 8 to 10 are unused, and 11 to 14 carry the same
    ''' numbers as in MessageDialogResult2, so a value casts across unchanged.
    ''' </summary>
    None = 0
    ButtonOK = 1
    OK = 1
    ButtonCancel = 2
    BTN_CANCEL = 2
    ButtonAbort = 3
    ButtonRetry = 4
    ButtonIgnore = 5
    ButtonYes = 6
    ButtonNo = 7
    No = 7
    Button11 = 11
    Button12 = 12
    Button13 = 13
    Button14 = 14
End Enum

''' <summary>メッセージ画面の戻り値（1～7 は DialogResult と同じ）</summary>
Public Enum MessageDialogResult2
    ''' <summary>
    ''' Value 0 means nothing was chosen; BTN_OK and BTN_CANCEL alias 1 and 2.
    ''' </summary>
    None = 0
    OK = 1
    BTN_OK = 1
    Cancel = 2
    BTN_CANCEL = 2
    Abort = 3
    Retry = 4
    Ignore = 5
    Yes = 6
    No = 7
    Button11 = 11
    Button12 = 12
    Button13 = 13
    Button14 = 14
End Enum

''' <summary>メッセージ置換パラメータ（%Parameter% を ChangeString に置換）</summary>
Public Class MessageParameter
    ''' <summary>
    ''' Parameter names the placeholder and ChangeString gives its replacement, so Parameter "Name"
    ''' with ChangeString "ABC" turns %Name% into ABC.
    ''' </summary>
    Public Property Parameter As String
    Public Property ChangeString As String
End Class

''' <summary>メッセージ情報</summary>
Public Class MessageInfoData
    Public Property MessageID As String
    Public Property MessageTitle As String
    Public Property MessageContents As String
    ''' <summary>
    ''' MessageLevel defaults to 0, the error level, when not set.
    ''' </summary>
    Public Property MessageLevel As MessageLevel
End Class

''' <summary>メッセージ情報（HTML・カスタムボタン付き）</summary>
Public Class MessageInfoData2
    Inherits MessageInfoData
    ''' <summary>
    ''' Because it inherits MessageInfoData, a MessageInfoData2 can be used wherever the basic
    ''' message data is expected.
    ''' </summary>
    Public Property MessageIsHTML As Boolean
    Public Property OutputSize As OutputSize
    Public Property ButtonInitFocus As MessageButtonInitFocus
    ''' <summary>
    ''' CustomInitReturnCode defaults to None (0) until set.
    ''' </summary>
    Public Property CustomInitReturnCode As MessageDialogResult2
    Public Property CustomBottomText1 As String
    Public Property CustomBottomText2 As String
    Public Property CustomBottomText3 As String
    Public Property CustomBottomText4 As String
    ''' <summary>
    ''' Colors are kept as strings; this type does not parse or check them.
    ''' </summary>
    Public Property CustomBottomBackColor1 As String
    Public Property CustomBottomBackColor2 As String
    Public Property CustomBottomBackColor3 As String
    Public Property CustomBottomBackColor4 As String
    Public Property CustomBottomTextColor1 As String
    Public Property CustomBottomTextColor2 As String
    Public Property CustomBottomTextColor3 As String
    Public Property CustomBottomTextColor4 As String
End Class

''' <summary>複数メッセージ表示用</summary>
Public Class MessageInfoCollection
    Inherits List(Of MessageInfoData)

    ''' <summary>
    ''' Uses the List indexer, so an index out of range throws.
    ''' </summary>
    Public Function GetMessageInfoData(ByVal index As Integer) As MessageInfoData
        Return Me(index)
    End Function
End Class

''' <summary>メッセージ表示結果</summary>
Public Class MessageInfoResultData
    ''' <summary>
    ''' DialogResult is a plain Integer, so a Yes answer is stored as 6, the number of
    ''' MessageDialogResult2.Yes.
    ''' </summary>
    Public Property DialogResult As Integer
    Public Property IsCheckBox As Boolean
End Class
