' Defines a one-method interface whose implementers respond to an acknowledgement call, with
' strict typing enforced.
Option Strict On
Option Explicit On

Public Interface IWelcomeContract
    Sub Acknowledge()
End Interface
