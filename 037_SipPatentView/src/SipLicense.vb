''' <summary>
''' Licence codes of the user (User.License, the server's inavtype) that the patent view checks:
''' above NoColon, the free licence, the search buttons are enabled; SearchByColon is the bit of the
''' licences that leave out the selection button.
''' </summary>
Public Enum SipLicense
    NoColon = 1
    SearchByColon = 2
End Enum
