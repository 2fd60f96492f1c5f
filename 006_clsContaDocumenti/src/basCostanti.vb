' Moved here as it was from 003_FatturaPA basModulo.6.vb (006's counters call it and 003 references 006).
Public Module basCostanti

    ''' <summary>
    ''' Maps a document type code to its description. The match is case-sensitive, and any unlisted
    ''' code is returned unchanged.
    ''' </summary>
    Public Function RestituisciTipoDoc(ByVal TipoDoc As String) As String
        ' The code is compared as given, without trimming, so " TD01" or "td01" falls to Case
        ' Else.
        Select Case TipoDoc
            Case "TD01"
                ' Each description starts with its code, so the result can be shown alone: "TD01"
                ' becomes "TD01 fattura".
                RestituisciTipoDoc = "TD01 fattura"

            Case "TD02"
                RestituisciTipoDoc = "TD02 acconto/anticipo su fattura"

            Case "TD03"
                RestituisciTipoDoc = "TD03 acconto/anticipo su parcella"

            Case "TD04"
                RestituisciTipoDoc = "TD04 nota di credito"

            Case "TD05"
                RestituisciTipoDoc = "TD05 nota di debito"

            Case "TD06"
                RestituisciTipoDoc = "TD06 parcella"

            Case "TD07"
                RestituisciTipoDoc = "TD07 fattura semplificata"

            Case "TD08"
                RestituisciTipoDoc = "TD08 nota di credito semplificata"

            Case "TD09"
                RestituisciTipoDoc = "TD09 nota di debito semplificata"

            ' The list jumps from TD09 to TD16, so TD10 to TD15 come back bare, for example
            ' "TD10".
            Case "TD16"
                RestituisciTipoDoc = "TD16 integrazione fattura reverse charge interno"

            Case "TD17"
                RestituisciTipoDoc = "TD17 integrazione / autofattura per acquisto servizi dall'estero"

            Case "TD18"
                RestituisciTipoDoc = "TD18 integrazione per acquisto di beni intracomunitari"

            Case "TD19"
                RestituisciTipoDoc = "TD19 integrazione / autofattura per acquisto di beni ex art.17 c.2 DPR 633/72"

            Case "TD20"
                RestituisciTipoDoc = "TD20 Autofattura per regolarizzazione e integrazione delle fatture (ex art. 6 c.9-bis d.lgs. 471/97 o art. 46 c.5 d.l. 331/93)"

            Case "TD21"
                RestituisciTipoDoc = "TD21 autofattura per splafonamento"

            Case "TD22"
                RestituisciTipoDoc = "TD22 estrazione beni da Deposito IVA"

            Case "TD23"
                RestituisciTipoDoc = "TD23 estrazione beni da Deposito IVA con versamento dell'IVA"

            Case "TD24"
                RestituisciTipoDoc = "TD24 fattura differita di cui all art. 21, comma 4, terzo periodo lett. a) DPR 633/72"
            Case "TD25"
                RestituisciTipoDoc = "TD25 fattura differita di cui all'art. 21, comma 4, terzo periodo lett. b) DPR 633/72"

            Case "TD26"
                RestituisciTipoDoc = "TD26 cessione di beni ammortizzabili e per passaggi interni (ex art.36 DPR 633/72)"

            Case "TD27"
                RestituisciTipoDoc = "TD27 fattura per autoconsumo o per cessioni gratuite senza rivalsa"

            Case "TD28"
                ' TD28 and TD29 close the list; any later code comes back unchanged.
                RestituisciTipoDoc = "TD28 acquisti da San Marino con IVA (fattura cartacea)"
            Case "TD29"
                RestituisciTipoDoc = "TD29 Comunicazione per omessa o irregolare fatturazione (art. 6, comma 8, D.Lgs. 471/97)"


            ' Nothing and "" also reach here and are returned as they are.
            Case Else
                ' The result is set by assigning to the function name, and each case assigns it
                ' exactly once.
                RestituisciTipoDoc = TipoDoc
        End Select
    End Function

End Module
