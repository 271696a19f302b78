' Finds, opens, places and closes one side menu form, always looked up by its fixed form ID under
' the root node of FormController. OpenSideMenu decides whether the menu may open, then opens it
' through OpenePAPForm and, if no position is saved, places it based on the root form's monitor.
' OpenePAPForm briefly overrides a local setting and the root form's business kind around
' FormController.Open, then restores both. OpenLoungeSearch and CloseSideMenu reuse the same
' lookup, so every method works on the same single instance.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' SideÉÅÉjÉÖÅ[Ç…ä÷Ç∑ÇÈä«óùÉNÉâÉXÅB
''' </summary>
Public Class SideMenuController

    ''' <summary>
    ''' The ID used for every lookup and open call in this class, and the first part of the key
    ''' under which the menu's saved position is stored.
    ''' </summary>
    Private Const FormID_SideMenu As String = "frmCmmSideMenu"

    ''' <summary>
    ''' SideMenuï\é¶ÇÃóLëﬁÇãÅÇﬂÇ‹Ç∑ÅB
    ''' </summary>
    Public Shared Function IsShowSideMenu() As Boolean

        ' The search starts from the root node, so the menu counts as shown wherever it sits in
        ' the form tree.
        Dim sideForm As FormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
        If sideForm Is Nothing Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' é¿çsëIëÇìÆîÇÃÇΩÇﬂePAPâÊñ Ç ã≠êßìIÇ…äJÇ´Ç‹Ç∑ÅB
    ''' </summary>
    ''' <param name="formID">ÉtÉHÅ[ÉÄID</param>
    ''' <returns>True:óòópâ¬ / False:óòópïsâ¬</returns>
    ''' <remarks>é¿çsëIëÉÑÅ[ÉãÇÃóòópêßå¿ÇñºÇ≠è„ÅAëIëÇ¬åèèÑàÍóóâÊñ Ç¬åèãÅÇﬂÇÈÇ‹Ç≈Çï€èÿÇ∑ÇÈÇ±Ç∆ÇÕï€èÿÇµÇ‹Ç∑ÅB</remarks>
    Public Shared Function OpenePAPForm(ByVal formID As String) As Boolean

        ' Same as the two-argument overload, with no DataHolder passed on.
        Return OpenePAPForm(formID, Nothing)

    End Function
    ''' <summary>
    ''' é¿çsëIëÇìÆîÇÃÇΩÇﬂePAPâÊñ Ç ã≠êßìIÇ…äJÇ´Ç‹Ç∑ÅB
    ''' </summary>
    ''' <param name="formID">ÉtÉHÅ[ÉÄID</param>
    ''' <returns>True:óòópâ¬ / False:óòópïsâ¬</returns>
    ''' <remarks>é¿çsëIëÉÑÅ[ÉãÇÃóòópêßå¿ÇñºÇ≠è„ÅAëIëÇ¬åèèÑàÍóóâÊñ Ç¬åèãÅÇﬂÇÈÇ‹Ç≈Çï€èÿÇ∑ÇÈÇ±Ç∆ÇÕï€èÿÇµÇ‹Ç∑ÅB</remarks>
    Public Shared Function OpenePAPForm(ByVal formID As String, ByVal dataHolder As DataHolder) As Boolean

        '--------------------------------------------------
        '⁄íÜèúäOèàóùÅ@äJènÅ@2015/07/15
        '--------------------------------------------------
        Dim saveSetting As Boolean = LocalSettings.Instance.AlwaysReplaceForm
        ' The current values are read before anything changes so the Finally block can put them
        ' back.
        Dim rootForm As FormBase = FormController.Instance.RootNode.Form
        Dim bizKbn As String = rootForm.UserContext.Komonsaki.BusinessKbn
        ' The Finally block restores both values even when Open throws, so the temporary values
        ' never outlive this call.
        Try
            ' During Open, AlwaysReplaceForm is False and BusinessKbn is "C2", whatever the user's
            ' own values are. Open's result is returned unchanged.
            LocalSettings.Instance.AlwaysReplaceForm = False
            rootForm.UserContext.Komonsaki.BusinessKbn = "C2"
            Return FormController.Instance.Open(formID, rootForm, True, dataHolder)
        Finally
            LocalSettings.Instance.AlwaysReplaceForm = saveSetting
            rootForm.UserContext.Komonsaki.BusinessKbn = bizKbn
        End Try
        '--------------------------------------------------
        '⁄íÜèúäOèàóùÅ@èIóπÅ@2015/07/15
        '--------------------------------------------------

    End Function

    ''' <summary>
    ''' SideÉÅÉjÉÖÅ[Çäπã≠ì¡îÇÃÇ›Ç≈çsÇ¢Ç‹Ç∑ÅB
    ''' </summary>
    Public Shared Sub OpenSideMenu(ByVal userContext As UserContextData, ByVal IsAlwaysOpen As Boolean)
        Dim rootForm As FormBase = FormController.Instance.RootNode.Form
        ' Remote sessions of users flagged IsKomonsakiUser never get the side menu, even when
        ' IsAlwaysOpen is True.
        If AccessController.Instance.isRemote AndAlso userContext.User.IsKomonsakiUser Then
            Return
        End If
        ' Unless the caller forces it or the local setting asks for it, only a cloud free licence
        ' lets the menu open. For example, with IsAlwaysOpen False, IsOpenSideMenu False and a
        ' non-cloud setup, the method returns here.
        If Not IsAlwaysOpen AndAlso Not LocalSettings.Instance.IsOpenSideMenu Then
            If AccessController.Instance.isCloud() Then
                If Not AccessController.Instance.IsCloudFreeLicence() Then
                    Return
                End If
            Else
                Return
            End If
        End If
        ' If the menu already exists, the Else branch at the end restores and activates it instead
        ' of opening a second one.
        Dim sideFormBase As FormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
        If sideFormBase Is Nothing Then
            ' Each opening path below moves the form only when no position is saved for it; a
            ' saved position is left alone.
            Dim targetMonitor As Screen = MonitorController.GetMonitor(rootForm)
            If targetMonitor Is Nothing Then
                ' With no monitor found for the root form, the menu goes to the top-right corner
                ' of the primary screen's working area.
                OpenePAPForm(FormID_SideMenu)
                sideFormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
                If sideFormBase IsNot Nothing Then
                    ' The position key is the form ID, "#" and the form's depth in the tree, so at
                    ' depth 2 it would be "frmCmmSideMenu#2".
                    Dim sideFormPos As LocalSettings.FormPosition = LocalSettings.Instance.GetFormPosition(sideFormBase.FormID & "#" & FormController.Instance.GetDepth(sideFormBase))
                    If sideFormPos Is Nothing Then
                        Dim rc As Rectangle = Screen.PrimaryScreen.WorkingArea
                        sideFormBase.Location = New Point(rc.Right - sideFormBase.Width, rc.Top)
                    End If
                End If
            Else
                ' Monitors narrower than 1280 pixels never place the menu beside the root form. It
                ' goes to another monitor, or is opened only when forced.
                If targetMonitor.Bounds.Width < 1280 Then
                    '1280ñ¢ñûÇÃâÊñ Ç…ÇÕí èÌÇÃSideÉÅÉjÉÖÅ[ï\é¶ÇÕçsÇ¢Ç‹Ç∑ÇÒÅB
                    If MonitorController.IsMultiMonitor Then
                        '1280ñ¢ñûÇÃâÊñ à»äOÇ≈SideÉÅÉjÉÖÅ[Çï\é¶Ç∑ÇÈèÍçáÇÕï°êîâÊñ Ç÷ÇÃï\é¶Ç∆Ç»ÇËÇ‹Ç∑ÇÃÇ≈ÅA
                        '2âÊñ ñ⁄ì‡ï”é–å†ÇÃâEë§Ç…ÇÃÇø≥ÇÙïÿèCÇµÇ‹Ç∑ÅB
                        OpenePAPForm(FormID_SideMenu)
                        sideFormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
                        If sideFormBase IsNot Nothing Then
                            Dim sideFormPos As LocalSettings.FormPosition = LocalSettings.Instance.GetFormPosition(sideFormBase.FormID & "#" & FormController.Instance.GetDepth(sideFormBase))
                            If sideFormPos Is Nothing Then
                                ' The menu goes on the first monitor from GetMonitorList. If that
                                ' monitor's left edge is at or right of the root's monitor, the
                                ' menu sits at its left edge; otherwise it sits at its right edge.
                                Dim monitorList() As Screen = MonitorController.GetMonitorList(targetMonitor, 0)
                                If monitorList.Length > 0 Then
                                    Dim targetMonitor2 As Screen = monitorList(0)
                                    If targetMonitor.Bounds.Left <= targetMonitor2.Bounds.Left Then
                                        sideFormBase.Location = New Point(targetMonitor2.WorkingArea.Left, targetMonitor2.WorkingArea.Top)
                                    Else
                                        sideFormBase.Location = New Point(targetMonitor2.WorkingArea.Right - sideFormBase.Width, targetMonitor2.WorkingArea.Top)
                                    End If
                                End If
                            End If
                        End If
                    ElseIf IsAlwaysOpen Then
                        '1280ñ¢ñûÇÃí PCÇàÍâÊñ ÇéÊÇËÇ±ÇÕÇµÇΩèÍçáÇ≈ÅASideÉÅÉjÉÖÅ[Çï\é¶Ç∑ÇÈèÍçáÇÕí èÌÇÃSideÉÅÉjÉÖÅ[ÇÃÇ›ï\é¶Ç∑ÇÈÅB
                        OpenePAPForm(FormID_SideMenu)
                        ' Reached only when IsAlwaysOpen is True. A single narrow monitor without
                        ' it opens nothing, and the menu goes to that monitor's top-right corner.
                        sideFormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
                        If sideFormBase IsNot Nothing Then
                            Dim sideFormPos As LocalSettings.FormPosition = LocalSettings.Instance.GetFormPosition(sideFormBase.FormID & "#" & FormController.Instance.GetDepth(sideFormBase))
                            If sideFormPos Is Nothing Then
                                sideFormBase.Location = New Point(targetMonitor.WorkingArea.Right - sideFormBase.Width, targetMonitor.WorkingArea.Top)
                            End If
                        End If
                    End If
                Else
                    '1280à»è„Ç≈SideMenuô[Çh

                    '--------------------------------------------------
                    'SideÉÅÉjÉÖÅ[èåèïœçXÅÊå≥ÉXÉNÉäÅ[Éì
                    '--------------------------------------------------
                    OpenePAPForm(FormID_SideMenu)

                    ' From 1280 pixels up, the root form and the menu are placed side by side on
                    ' the same monitor.
                    sideFormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
                    If sideFormBase IsNot Nothing Then
                        Dim sideFormPos As LocalSettings.FormPosition = LocalSettings.Instance.GetFormPosition(sideFormBase.FormID & "#" & FormController.Instance.GetDepth(sideFormBase))
                        If sideFormPos Is Nothing Then
                            ' Between 1280 and 1365 pixels, the menu is made narrower by the
                            ' shortfall. At 1280 the width becomes 333 - 86 = 247.
                            If targetMonitor.Bounds.Width < 1366 Then
                                sideFormBase.Size = New Size(333 - (1366 - targetMonitor.Bounds.Width), sideFormBase.Size.Height)
                            End If
                            ' The pair is centred using integer division. For a 1920x1040 working
                            ' area, a 1000x700 root and a 333-wide menu: needWidth 1333, x = 293,
                            ' y = 170.
                            Dim needWidth As Integer = rootForm.Width + sideFormBase.Width
                            Dim x As Integer = (targetMonitor.WorkingArea.Width - needWidth) \ 2
                            Dim y As Integer = (targetMonitor.WorkingArea.Height - rootForm.Height) \ 2
                            ' The check uses the full monitor width, not the working area. When
                            ' the pair does not fit, the root goes to the left edge and the menu
                            ' to the right edge, at the same height.
                            If targetMonitor.Bounds.Width < needWidth Then
                                rootForm.Location = New Point(targetMonitor.WorkingArea.Left, targetMonitor.WorkingArea.Top + y)
                                sideFormBase.Location = New Point(targetMonitor.WorkingArea.Right - sideFormBase.Width, rootForm.Location.Y)
                            Else
                                rootForm.Location = New Point(targetMonitor.WorkingArea.Left + x, targetMonitor.WorkingArea.Top + y)
                                ' The menu sits right against the root form's right side, with
                                ' their tops aligned.
                                sideFormBase.Location = New Point(rootForm.Location.X + rootForm.Width, rootForm.Location.Y)
                            End If
                        End If
                    End If
                    '--------------------------------------------------
                    'Â±©≠èåèïœçXÅÊå≥ÉXÉNÉäÅ[Éì
                    '--------------------------------------------------

                End If
            End If
        Else

            ' A minimized existing menu is restored before it is activated, so it actually comes
            ' into view.
            If sideFormBase.WindowState = FormWindowState.Minimized Then
                sideFormBase.WindowState = FormWindowState.Normal
            End If
            sideFormBase.Activate()
        End If

    End Sub

    ''' <summary>
    ''' SideÉÅÉjÉÖÅ[Ç≈LoungeåüçıâÊñ ÇäJÇ´Ç‹Ç∑ÅB
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="ownerForm"></param>
    ''' <remarks></remarks>
    Public Shared Sub OpenLoungeSearch(ByVal userContext As UserContextData, ByVal ownerForm As FormBase)

        If AccessController.Instance.isRemote AndAlso userContext.User.IsKomonsakiUser Then
            Return
        End If
        ' When the owner is a modal dialog and the menu is showing, the menu is closed before
        ' OpenSideMenu runs.
        If ownerForm.IsModalDialog AndAlso SideMenuController.IsShowSideMenu Then
            CloseSideMenu()
        End If
        ' Passing True skips the settings and licence check in OpenSideMenu. The remote check
        ' above still applies.
        OpenSideMenu(userContext, True)
        Dim sideForm As FormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
        If sideForm IsNot Nothing Then
            sideForm.BringToFront()
            sideForm.Activate()
            ' The side menu form's "OpenLoungeSearch" method is called by name with the user
            ' context and the owner's form ID, so renaming that method on the form breaks this
            ' call.
            InstanceUtil.ExcuteInstanceMethod(sideForm, "OpenLoungeSearch", userContext, ownerForm.FormID)
        End If

    End Sub

    ''' <summary>
    ''' SideMenuè¡ãéÇµÇ‹Ç∑ÅB
    ''' </summary>
    Public Shared Sub CloseSideMenu()

        ' Does nothing when no side menu is found.
        Dim sideForm As FormBase = FormController.Instance.FindForm(FormController.Instance.RootNode, FormID_SideMenu)
        If sideForm IsNot Nothing Then
            sideForm.Close()
        End If

    End Sub

End Class
