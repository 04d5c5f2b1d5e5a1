' The interface COM clients see on KB_Master (its ClassInterface is None). No member of KB_Master
' names it in an Implements clause, so it has no members.
Public Interface KBInterface
End Interface
