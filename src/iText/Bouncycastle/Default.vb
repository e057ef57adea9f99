' Declares an empty Friend class, visible only within this assembly.
Namespace iText.Bouncycastle
''' <summary>
''' Square brackets let the reserved word Default serve as the class name.
''' </summary>
Friend Class [Default]

End Class
End Namespace
