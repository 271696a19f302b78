Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data

Public Class FwkMessageInfoLogic
    Inherits BusinessLogicBase
    ''' <summary>エラーメッセージを取得します</summary>
    ''' <param name="userContext">ユーザーコンテキスト</param>
    ''' <param name="MessageID">メッセージＩＤ</param>
    ''' <param name="MessageParam1">置換用パラメータ1</param>
    ''' <param name="MessageStr1">置換後文字1</param>
    ''' <param name="MessageParam2">置換用パラメータ2</param>
    ''' <param name="MessageStr2">置換後文字2</param>
    ''' <param name="MessageParam3">置換用パラメータ3</param>
    ''' <param name="MessageStr3">置換後文字3</param>
    Public Function GetMessageInfo(ByVal userContext As UserContextData, ByVal MessageID As String _
                                         , Optional ByVal MessageParam1 As String = "", Optional ByVal MessageStr1 As String = "" _
                                         , Optional ByVal MessageParam2 As String = "", Optional ByVal MessageStr2 As String = "" _
                                         , Optional ByVal MessageParam3 As String = "", Optional ByVal MessageStr3 As String = "" _
                                         ) As MessageInfoData

        ' cntInt starts at -1 so the first kept pair lands at index 0. A pair is kept only when
        ' its name is non-empty, so skipped pairs leave no gaps: with only the second and third
        ' names set, they occupy indexes 0 and 1. With no names set, parameters stays Nothing.
        Dim cntInt As Integer = -1
        Dim parameters() As MessageParameter = Nothing
        If MessageParam1 <> "" Then
            cntInt = cntInt + 1
            ' ReDim Preserve grows the array by one slot and keeps the entries already added.
            ReDim Preserve parameters(cntInt)
            parameters(cntInt) = New MessageParameter
            parameters(cntInt).Parameter = MessageParam1
            ' A non-empty name with an empty value makes the placeholder disappear from the text.
            parameters(cntInt).ChangeString = MessageStr1
        End If
        If MessageParam2 <> "" Then
            cntInt = cntInt + 1
            ReDim Preserve parameters(cntInt)
            parameters(cntInt) = New MessageParameter
            parameters(cntInt).Parameter = MessageParam2
            parameters(cntInt).ChangeString = MessageStr2
        End If
        If MessageParam3 <> "" Then
            cntInt = cntInt + 1
            ReDim Preserve parameters(cntInt)
            parameters(cntInt) = New MessageParameter
            parameters(cntInt).Parameter = MessageParam3
            parameters(cntInt).ChangeString = MessageStr3
        End If

        Return GetMessageInfoEX(userContext, MessageID, parameters)
    End Function

    ''' <summary>エラーメッセージを取得します</summary>
    Public Function GetMessageInfoEX(ByVal userContext As UserContextData, ByVal MessageID As String, ByVal Parameters() As MessageParameter) As MessageInfoData

        ' Pairs are applied in array order, each name wrapped in percent signs. Replace changes
        ' every occurrence and by default matches case-sensitively. Because order matters, if the
        ' first pair's value contains %B% and a later pair is named B, the inserted text is
        ' replaced as well.
        Dim dac As New MessageInfoDac
        Dim retData As MessageInfoData = dac.GetMessageInfo(userContext, MessageID)

        ' A missing message comes back as Nothing, so callers must check before reading
        ' MessageTitle or MessageContents.
        If retData Is Nothing Then
            Return Nothing
        End If

        If Parameters Is Nothing Then
            Return retData
        Else
            For Each Parameter As MessageParameter In Parameters
                retData.MessageTitle = Replace(retData.MessageTitle, "%" & Parameter.Parameter & "%", Parameter.ChangeString)
                retData.MessageContents = Replace(retData.MessageContents, "%" & Parameter.Parameter & "%", Parameter.ChangeString)
            Next
        End If

        Return retData
    End Function
    ''' <summary>エラーメッセージを取得します</summary>
    ''' <param name="userContext">ユーザーコンテキスト</param>
    ''' <param name="MessageID">メッセージＩＤ</param>
    ''' <param name="MessageParam1">置換用パラメータ1</param>
    ''' <param name="MessageStr1">置換後文字1</param>
    ''' <param name="MessageParam2">置換用パラメータ2</param>
    ''' <param name="MessageStr2">置換後文字2</param>
    ''' <param name="MessageParam3">置換用パラメータ3</param>
    ''' <param name="MessageStr3">置換後文字3</param>
    Public Function GetMessageInfo2(ByVal userContext As UserContextData, ByVal MessageID As String _
                                         , Optional ByVal MessageParam1 As String = "", Optional ByVal MessageStr1 As String = "" _
                                         , Optional ByVal MessageParam2 As String = "", Optional ByVal MessageStr2 As String = "" _
                                         , Optional ByVal MessageParam3 As String = "", Optional ByVal MessageStr3 As String = "" _
                                         ) As MessageInfoData2

        ' Packs the pairs exactly as GetMessageInfo does; only the method called at the end
        ' differs.
        Dim cntInt As Integer = -1
        Dim parameters() As MessageParameter = Nothing
        If MessageParam1 <> "" Then
            cntInt = cntInt + 1
            ReDim Preserve parameters(cntInt)
            parameters(cntInt) = New MessageParameter
            parameters(cntInt).Parameter = MessageParam1
            parameters(cntInt).ChangeString = MessageStr1
        End If
        If MessageParam2 <> "" Then
            cntInt = cntInt + 1
            ReDim Preserve parameters(cntInt)
            parameters(cntInt) = New MessageParameter
            parameters(cntInt).Parameter = MessageParam2
            parameters(cntInt).ChangeString = MessageStr2
        End If
        If MessageParam3 <> "" Then
            cntInt = cntInt + 1
            ReDim Preserve parameters(cntInt)
            parameters(cntInt) = New MessageParameter
            parameters(cntInt).Parameter = MessageParam3
            parameters(cntInt).ChangeString = MessageStr3
        End If

        Return GetMessageInfoEX2(userContext, MessageID, parameters)
    End Function

    ''' <summary>エラーメッセージを取得します</summary>
    Public Function GetMessageInfoEX2(ByVal userContext As UserContextData, ByVal MessageID As String, ByVal Parameters() As MessageParameter) As MessageInfoData2

        Dim dac As New MessageInfoDac2
        ' Unlike GetMessageInfoEX, this reads through MessageInfoDac2 and substitutes folder
        ' placeholders before the caller's pairs.
        Dim retData As MessageInfoData2 = dac.GetMessageInfo(userContext, MessageID)
        Dim helpFolder As String

        If retData Is Nothing Then
            Return Nothing
        End If
        ' This help path is used only when the running program is not the one executable named
        ' below.
        helpFolder = PathInfo.GetHelpChmPath(False)
        ' Argument 0 is the running executable's path; its file name is upper-cased so the name
        ' check ignores case. On a match, the help folder comes from the InstallPosition setting
        ' combined with a fixed cache subfolder.
        If IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper = "EPAPCLOUD.EXE" Then
            retData.MessageContents = Replace(retData.MessageContents, "%HelpFolder%", "File:///" & IO.Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud\Cache\Help\"))
        Else
            retData.MessageContents = Replace(retData.MessageContents, "%HelpFolder%", "File:///" & helpFolder)

        End If
        Dim App2Folder As String
        ' The same executable check repeats here. In the other branch Application2\ is appended to
        ' the ePAPFolder setting by plain concatenation, so that setting must end with a path
        ' separator for the result to be a valid folder.
        If IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper = "EPAPCLOUD.EXE" Then
            retData.MessageContents = Replace(retData.MessageContents, "%App2Folder%", "File:///" & IO.Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud\Cache\Application2\"))
        Else
            App2Folder = RegUtil.GetSettingString("ePAPFolder", "SystemInfo")
            retData.MessageContents = Replace(retData.MessageContents, "%App2Folder%", "File:///" & App2Folder & "Application2\")
        End If
        ' Folder placeholders are already filled, so a caller pair named HelpFolder or App2Folder
        ' finds nothing to replace in the contents, though it still applies to the title.
        If Parameters Is Nothing Then
            Return retData
        Else
            For Each Parameter As MessageParameter In Parameters
                retData.MessageTitle = Replace(retData.MessageTitle, "%" & Parameter.Parameter & "%", Parameter.ChangeString)
                retData.MessageContents = Replace(retData.MessageContents, "%" & Parameter.Parameter & "%", Parameter.ChangeString)
            Next
        End If

        Return retData
    End Function
End Class
