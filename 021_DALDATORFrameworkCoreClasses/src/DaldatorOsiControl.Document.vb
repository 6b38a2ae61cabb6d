' Produces images of the channels and reports the closing state. CopyClip backs up the mouse point
' sample of the unique channels and marks every channel as copying while the base control renders
' the clip. Afterwards it restores each channel's previous flag, and it resets the backup only if
' this call made it. CopyChannelsTotalViewClip composes each visible channel's total-view image
' onto one bitmap. Within a collection the unselected channels are drawn first and the selected
' ones last; for HasUnique the group that holds the selected channel is drawn first.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Database.INTERFACEs
Imports DALDATOR.Framework.Language.INTERFACEs
Imports DALDATOR.Framework.Software.INTERFACEs
Imports DALDATOR.Framework.Core.Controls
Imports System.Drawing

Namespace DALDATOR.Framework.Core.Classes
    Partial Public Class DaldatorOsiControl

        Public ReadOnly Property IsClosing() As Boolean Implements Core.INTERFACEs.IFotGraphControl.IsClosing
            Get
                Return _isClosing
            End Get
        End Property

        ''' <summary>
        ''' Backs up the mouse point sample of each unique channel. It returns False if the control
        ''' is not open, or when a channel already has a backup, and then backs up none. True
        ''' means this call made the backups and the caller must reset them.
        ''' </summary>
        Public Overridable Function BackupCopyClipMousePointSampleData() As Boolean
            If Not IsOpen Then Return False

            Dim channelItem As OsiChannel
            ' No backup is made when any channel already holds one.
            For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                If channelItem.BackupCopyClipMousePointSampleAvailable Then Return False
            Next
            For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                channelItem.BackupCopyClipMousePointSampleData()
            Next
            Return True
        End Function
        Public Overridable Sub ResetCopyClipMousePointSample()
            Dim channelItem As OsiChannel
            For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                channelItem.ResetCopyClipMousePointSample()
            Next
        End Sub

        ''' <summary>
        ''' Reports the value of the first unique channel only; with no unique channels the loop
        ''' ends and the getter returns False, the default for Boolean.
        ''' </summary>
        Public Overridable ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean
            Get
                Dim channelItem As OsiChannel
                For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                    Return channelItem.BackupCopyClipMousePointSampleAvailable
                Next
            End Get
        End Property

        Public Overrides Function CopyClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, ByVal backGroundColor As System.Drawing.Color, ByRef userImage As System.Drawing.Bitmap) As System.Drawing.Bitmap
            ' flag is True only when this call created the backups, so a backup made by an outer
            ' caller is left for that caller to reset.
            Dim flag As Boolean = BackupCopyClipMousePointSampleData()
            Try
                Dim channelItem As OsiChannel
                ' Holds each channel's previous _copyingClip value by position; the restore in the
                ' Finally relies on AllOsiChannels enumerating in the same order both times.
                Dim Ports As New List(Of Boolean)
                For Each channelItem In AllOsiChannels
                    Ports.Add(channelItem._copyingClip)
                    channelItem._copyingClip = True
                Next
                Try
                    CopyClip = MyBase.CopyClip(imageWidth, imageHeight, backGroundColor, userImage)
                Finally
                    Dim I As Integer = 0
                    For Each channelItem In AllOsiChannels
                        channelItem._copyingClip = Ports(I)
                        I += 1
                    Next
                End Try
            Finally
                ' Runs even if the base copy throws, so backups made by this call are never left
                ' behind.
                If flag Then ResetCopyClipMousePointSample()
            End Try
        End Function

        Public Overridable Function CopyChannelsTotalViewClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, Optional ByVal userImage As System.Drawing.Bitmap = Nothing) As System.Drawing.Bitmap
            ' Defaults to HasUnique, which draws both groups in an order chosen from the selected
            ' channel.
            Return CopyChannelsTotalViewClip(Enums.UniqueState.HasUnique, imageWidth, imageHeight, userImage)
        End Function
        Public Overridable Function CopyChannelsTotalViewClip(ByVal unique As Enums.UniqueState, ByVal imageWidth As UShort, ByVal imageHeight As UShort, Optional ByVal userImage As System.Drawing.Bitmap = Nothing) As System.Drawing.Bitmap
            ' imageWidth and imageHeight are UShort, so these checks only catch zero.
            If imageWidth <= 0 Then Return Nothing
            If imageHeight <= 0 Then Return Nothing
            If OsiChannels Is Nothing Then Return Nothing
            If OsiChannels.Count = 0 Then Return Nothing

            ' Without a usable image, a transparent one of the requested size is created.
            ' Otherwise the channels are drawn over the caller's image, and that same image is
            ' returned.
            If BitmapEx.IsEmptyOrNull(userImage) Then userImage = CreateTransparentImage(imageWidth, imageHeight)
            Using imageGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(userImage)
                Select Case unique
                    Case Enums.UniqueState.IsRightUnique, Enums.UniqueState.HasNotUnique
                        drawChannelsTotalViewClip(OsiChannels(unique), imageWidth, imageHeight, imageGraphics)
                    Case Enums.UniqueState.HasUnique
                        ' With no selected channel nothing is drawn and the image comes back
                        ' unchanged; UniqueState values not listed in this Select also draw
                        ' nothing.
                        If SelectedChannel Is Nothing Then Exit Select
                        ' The group containing the selected channel is drawn first, so the other
                        ' group paints over it. Example: a selected HasNotUnique channel gives
                        ' HasNotUnique first, then IsRightUnique.
                        If SelectedChannel.Unique = Enums.UniqueState.IsRightUnique Then
                            drawChannelsTotalViewClip(OsiChannels(Enums.UniqueState.IsRightUnique), imageWidth, imageHeight, imageGraphics)
                            drawChannelsTotalViewClip(OsiChannels(Enums.UniqueState.HasNotUnique), imageWidth, imageHeight, imageGraphics)
                        Else
                            drawChannelsTotalViewClip(OsiChannels(Enums.UniqueState.HasNotUnique), imageWidth, imageHeight, imageGraphics)
                            drawChannelsTotalViewClip(OsiChannels(Enums.UniqueState.IsRightUnique), imageWidth, imageHeight, imageGraphics)
                        End If
                End Select
            End Using

            Return userImage
        End Function
        Private Sub drawChannelsTotalViewClip(ByVal channelCollection As OsiChannelCollection, ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal imageGraphics As System.Drawing.Graphics)
            ' Two passes over the same collection. In the first, blnDrawBlackChannel is False and
            ' only unselected channels are drawn. In the second, it equals blnBlackChannel and
            ' only selected channels are drawn, so they land on top. Invisible channels are
            ' skipped in both passes.
            Dim blnBlackChannel As Boolean = True
            Dim blnDrawBlackChannel As Boolean = False
            Dim channelItem As OsiChannel
            Dim channelImage As System.Drawing.Bitmap
            Do
                For Each channelItem In channelCollection
                    If Not blnDrawBlackChannel Then
                        If channelItem.Selected Then Continue For
                    ElseIf blnDrawBlackChannel = blnBlackChannel Then
                        If Not channelItem.Selected Then Continue For
                    End If
                    If Not channelItem.Visible Then Continue For


                    ' Each channel renders its own full-size image, which is drawn at the origin
                    ' and disposed right after, even when drawing throws.
                    channelImage = channelItem.CopyChannelTotalViewClip(imageWidth, imageHeight)
                    Try
                        If BitmapEx.IsNotEmptyOrNull(channelImage) Then imageGraphics.DrawImage(channelImage, New System.Drawing.Point(0, 0))
                    Finally
                        If channelImage IsNot Nothing Then channelImage.Dispose()
                    End Try
                Next
                ' Exits after the second pass; the first pass only switches blnDrawBlackChannel
                ' and loops once more.
                If blnDrawBlackChannel Then Exit Do
                blnDrawBlackChannel = True
            Loop
        End Sub

    End Class

End Namespace
