Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>State shared by the ribbon, context menu, event handler and commands.</summary>
Public Module VariablesNFunctions
    ''' <summary>The pickfirst set handed to the next command; Nothing when there is none.</summary>
    Public ImpliedSelectedObjIDs As ObjectId()
    Public HighlightedobjIdCol As ObjectIdCollection
    Public mvarIsCommandActive As Boolean
End Module
