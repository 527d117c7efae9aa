Partial Class Ci76Wcy
    Inherits Form

End Class
