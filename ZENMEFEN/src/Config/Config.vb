' Enumerates registry root hives and the Performance-or-Security priority for permanent memory.
Namespace Config
Public Enum RegistryBaseEnum
    ClassesRoot
    CurrentUser
    LocalMachine
    Users
End Enum
Public Enum PermanentMemoryPriority
    Performance
    Security
End Enum
End Namespace
