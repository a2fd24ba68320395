''' <summary>
''' Finds an estimate of the type in vochtype and the branch in brancode, listed as FindIC lists
''' its documents.
''' </summary>
Public Class FindEstimates
    Inherits FindIC

End Class
