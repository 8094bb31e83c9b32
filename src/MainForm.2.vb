Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents mode2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' False locks the controls when a conversion starts and True unlocks them when it ends.
    ''' </summary>
    Public Sub disableDuringConversion(ByVal value As Boolean)
        Dim e As Integer
        If Me.InvokeRequired Then
            ' From a worker thread the call is re-run on the UI thread, because the controls below
            ' may only be touched there. Invoke waits for it to finish.
            Me.Invoke(New BoolHandler(AddressOf disableDuringConversion), New Object() {value})
        Else
            ' True means a conversion has ended. Unless loading or a cancel was asked for, the
            ' finished file is unchecked and the timer starts the next checked file.
            If Not _isLoading AndAlso (value And Not _cancelRequested) Then
                ' Unchecking the finished item stops the scan below from picking it again.
                ' _currentIndex must be a valid index into listViewFile.Items here.
                listViewFile.Items(_currentIndex).Checked = False
                For e = 0 To listViewFile.Items.Count - 1
                    If listViewFile.Items(e).Checked Then
                        tmrNextConversion.Enabled = True
                        ' Returning here keeps the controls locked while the next conversion is
                        ' pending. They come back only once no checked file is left, on cancel, or
                        ' while loading.
                        Return
                    End If
                Next
            End If
            ' mIsConverting is always the opposite of value.
            mIsConverting = Not value
            BrowseButton.Enabled = value
            ConvertButton.Enabled = value
            saveBtn.Visible = value
            ' The cancel button shows only while the save button is hidden, so one of them is
            ' always on the strip.
            cancelBtn.Visible = Not value
            paramBtn.Enabled = value
            EditMenuItem.Enabled = value
            MainToolStrip.Enabled = value
            saveToolStripMenuItem.Enabled = value
            EditMenuItem.Enabled = value
            playToolStripMenuItem.Enabled = value
            pauseToolStripMenuItem.Enabled = value
            stopToolStripMenuItem1.Enabled = value
        End If
    End Sub
End Class
