''' <summary>
''' Declares an empty class with no members, fields or behavior.
''' </summary>
Class IObserver

End Class
