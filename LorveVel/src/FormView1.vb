''' <summary>
''' Declares FormView1 as a class whose body here adds no members.
''' </summary>
Public Class FormView1

End Class
