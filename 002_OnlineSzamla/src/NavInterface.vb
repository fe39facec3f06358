''' <summary>
''' Common to every request class: the constructor builds the empty header and user objects through
''' CreateEmptyObject before Utils fills them in.
''' </summary>
Public Interface NavInterface
    Sub CreateEmptyObject()
End Interface
