Module ModVALREREL310
    ' True when the Galbelio Bank client books the 310 deferral recognition as income.
    Friend bmGalbelioBankIsIncome As Boolean = False
End Module
