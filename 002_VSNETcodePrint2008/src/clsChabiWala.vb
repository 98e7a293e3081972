''' <summary>
''' The registration check. It accepts no code: every call reports the product code NONE and raises
''' no key, version or user, so the add-in always runs as the unregistered copy.
''' </summary>
Friend Class clsChabiWala

    Friend Event RegisteredKey(ByRef Key As String)
    Friend Event RegisteredProductCode(ByRef ProductCode As en_PRODUCT_CODES)
    Friend Event RegisteredVersion(ByRef Version As Short)
    Friend Event RegisteredUser(ByRef User As String)

    Friend Sub ChabiWala(ByVal UserName As String, ByVal RegistrationCode As String)
        RaiseEvent RegisteredProductCode(en_PRODUCT_CODES.PRODUCT_CODE_NONE)
    End Sub

End Class
