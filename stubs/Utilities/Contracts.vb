' Stand-in for the maker's Utilities library (Contracts): the option key contract that
' ServiceDefaultKeys implements.
Namespace Contracts

    Public Interface IServiceKeys
        ReadOnly Property ServerAddressKey As String
        ReadOnly Property ServerPortKey As String
        Property StoreAddressWhenChanged As Boolean
    End Interface

End Namespace
