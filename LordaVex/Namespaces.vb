Namespace LordaVex
End Namespace
