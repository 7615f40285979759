''' <summary>
''' Declares the BenchmarkForm class, which has no members of its own here.
''' </summary>
Public Class BenchmarkForm

End Class
