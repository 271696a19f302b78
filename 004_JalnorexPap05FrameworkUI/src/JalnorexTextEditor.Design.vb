' Adjusts how JalnorexTextEditor appears in the Windows Forms designer's property grid. Before
' filtering, the BorderStyle and SingleBorderColor descriptors are swapped for copies whose
' default values match what the control's constructor sets. After filtering, DBValue is dropped
' from the grid, so it is neither shown nor edited at design time.
Imports System.ComponentModel
Imports GrapeCity.Win.Input

Partial Public Class JalnorexTextEditor
    ''' <summary>
    '''     デザイン時設定用の内部クラス
    ''' </summary>
    ''' <remarks>
    '''     デザイン時設定にて、標準コントロールのデフォルト設定を変更するための内部クラス
    ''' </remarks>
    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner

        ''' <summary>
        '''     フィルター処理前の処理
        ''' </summary>
        ''' <param name="properties">プロパティ一覧</param>
        ''' <remarks>
        '''     継承元での処理を行った後で、デフォルト値を設定する
        ''' </remarks>
        Protected Overrides Sub PreFilterProperties(properties As System.Collections.IDictionary)
            MyBase.PreFilterProperties(properties)

            ' FixedSingle and SteelBlue equal the values the constructor assigns, so an untouched
            ' control is not shown as changed and the designer does not write these two settings
            ' into the form code.
            Call SetDefaultValue(Of JalnorexTextEditor, System.Windows.Forms.BorderStyle)(properties, "BorderStyle", "FixedSingle")
            Call SetDefaultValue(Of JalnorexTextEditor, System.Drawing.Color)(properties, "SingleBorderColor", "SteelBlue")
        End Sub

        ''' <summary>
        '''     フィルター処理終了後の処理
        ''' </summary>
        ''' <param name="Properties">プロパティ一覧</param>
        ''' <remarks>
        '''     DBValueプロパティをデザイナに表示しない
        ''' </remarks>
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub

        ''' <summary>
        '''     デフォルト値を設定するメソッド
        ''' </summary>
        ''' <typeparam name="componentType"></typeparam>
        ''' <typeparam name="propertyType"></typeparam>
        ''' <param name="properties"></param>
        ''' <param name="propertyName"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Sub SetDefaultValue(Of componentType, propertyType)(
            ByVal properties As System.Collections.IDictionary, _
            ByVal propertyName As String, _
            ByVal value As String)

            ' DefaultValueAttribute converts the value string to propertyType. CreateProperty
            ' builds a copy of the existing descriptor for componentType with that attribute
            ' added, so an entry must already exist under propertyName; the copy then replaces it
            ' in the dictionary.
            properties(propertyName) = TypeDescriptor.CreateProperty( _
                        GetType(componentType), _
                        CType(properties(propertyName), PropertyDescriptor), _
                        New DefaultValueAttribute(GetType(propertyType), value))
        End Sub

    End Class
End Class
