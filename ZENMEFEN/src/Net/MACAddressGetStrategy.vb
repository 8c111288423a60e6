' Lists four MAC-address lookup choices combining node requests and cache use.
Namespace Networking
Public Enum MACAddressGetStrategy
    RequestToNode
    UseCache
    CacheOrRequest
    RequestOrCache
End Enum
End Namespace
