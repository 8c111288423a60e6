Namespace Log
End Namespace
