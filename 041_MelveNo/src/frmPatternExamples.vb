' The pattern examples window that modMain keeps (mfrmPatternExamples). The form is missing and nothing in the program opens it yet, so it is a plain empty form.
Friend Class frmPatternExamples
    Inherits System.Windows.Forms.Form
End Class
