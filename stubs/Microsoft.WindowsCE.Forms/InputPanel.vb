' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft keyboard of a Windows CE handheld,
' which can't be had on a desktop. It only keeps the Enabled flag that the handheld programs
' switch; no keyboard is shown.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class
End Namespace
