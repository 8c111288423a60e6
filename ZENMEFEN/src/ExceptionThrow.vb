' Declares a callback passing a ServerConnection and an Exception, both by reference.
Option Strict On
Option Explicit On
Imports System.Net.Sockets

Public Delegate Sub OnExceptionThrow(ByRef ServerConn As ServerConnection, ByRef Ex As Exception)
