''' <summary>
''' Declares the application class, which adds no members of its own here.
''' </summary>
Class Application

End Class
