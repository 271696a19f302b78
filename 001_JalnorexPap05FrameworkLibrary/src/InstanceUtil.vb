Imports System.Reflection

''' <summary>
''' アセンブリファイル名とクラス名からインスタンスを作ります。クラス名は完全名でも単純名 (GetType.Name) でも構いません。
''' </summary>
Public Class InstanceUtil

    ''' <summary>アセンブリファイルの場所: Default はアプリケーションのフォルダ、Relative は PathInfo.GetUIAssemblyPath のフォルダ</summary>
    Public Enum PathType
        [Default]
        Relative
    End Enum

    ''' <summary>インスタンスを作ります。アセンブリかクラスが見つからないときは Nothing です。</summary>
    Public Shared Function CreateInstance(ByVal assemblyFile As String, ByVal className As String, Optional ByVal args As Object() = Nothing) As Object
        ' This uses the application folder and returns Nothing rather than throwing when the class
        ' is missing.
        Return CreateInstance2(assemblyFile, className, PathType.Default, False, False, args)
    End Function

    ''' <summary>
    ''' インスタンスを作ります。アセンブリかクラスが見つからないとき、throwOnError なら Pap05InvalidOperationException、
    ''' そうでなければ Nothing です。
    ''' </summary>
    Public Shared Function CreateInstance2(ByVal assemblyFile As String, ByVal className As String, ByVal pathType As PathType,
                                           ByVal isSystem As Boolean, ByVal throwOnError As Boolean, ByVal args As Object()) As Object
        ' Relative resolves the folder through PathInfo. Otherwise the AppDomain base directory is
        ' used.
        Dim folder As String = If(pathType = PathType.Relative, PathInfo.GetUIAssemblyPath(isSystem), AppDomain.CurrentDomain.BaseDirectory)
        Dim type As Type = FindType(LoadAssembly(folder, assemblyFile), className)
        If type Is Nothing Then
            If throwOnError Then Throw New Pap05InvalidOperationException("クラスが見つかりませんでした。" & assemblyFile & " : " & className)
            Return Nothing
        End If
        ' Activator selects the constructor matching args, and Nothing means the parameterless
        ' one. Errors from the constructor itself propagate whatever throwOnError says.
        Return Activator.CreateInstance(type, args)
    End Function

    ''' <summary>obj のメソッドを名前で呼び出し、戻り値を返します。</summary>
    Public Shared Function ExcuteInstanceMethod(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray args As Object()) As Object
        ' CallByName binds late by name. A missing method throws MissingMemberException instead of
        ' returning Nothing.
        Return CallByName(obj, methodName, CallType.Method, args)
    End Function

    ''' <summary>読み込み済みならそのアセンブリを、なければ folder から読み込みます。ファイルがなければ Nothing です。</summary>
    Private Shared Function LoadAssembly(ByVal folder As String, ByVal assemblyFile As String) As Assembly
        Dim fileName As String = IO.Path.GetFileName(assemblyFile)
        For Each loaded As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            ' Matching is by file name only, so an assembly already loaded from another folder is
            ' reused. Dynamic assemblies are skipped because their Location cannot be read.
            If Not loaded.IsDynamic AndAlso String.Equals(IO.Path.GetFileName(loaded.Location), fileName, StringComparison.OrdinalIgnoreCase) Then Return loaded
        Next
        Dim path As String = IO.Path.Combine(folder, assemblyFile)
        If Not IO.File.Exists(path) Then Return Nothing
        ' LoadFrom loads the assembly into the current AppDomain.
        Return Assembly.LoadFrom(path)
    End Function

    Private Shared Function FindType(ByVal asm As Assembly, ByVal className As String) As Type
        If asm Is Nothing Then Return Nothing
        ' First tries the name as a full type name, case-insensitively, without throwing.
        Dim type As Type = asm.GetType(className, False, True)
        If type IsNot Nothing Then Return type
        Dim types As Type()
        Try
            types = asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            ' When some types fail to load, Types still lists the ones that loaded and has Nothing
            ' in the other slots, hence the null check below.
            types = ex.Types
        End Try
        ' Falls back to the simple name, ignoring case. If several namespaces define the same
        ' name, the first type listed wins.
        Return types.FirstOrDefault(Function(t) t IsNot Nothing AndAlso String.Equals(t.Name, className, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
