/*
 * Checks a license key against a code derived from the current machine and exposes the outcome as
 * public flags and an expiry string. ControlloLicenza and VerificaNumeroLicenza read the stored
 * key and GUID through basModulo, get the machine code from CodiceMacchinaRilevato, and turn both
 * hex strings into decimals with Hex2Dec. They then decode the difference into a 14-character
 * string: its leading positions set the flags and its last eight characters become mDataScadenza.
 * The Restuisci accessors only return fields, so they reflect whatever the last check set, and one
 * of the two check methods has to run first. SalvaLicenza and SalvaGUID store the values that
 * later checks read back.
 */
using System;
using System.Management;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Licenza
{
    public class LicenzaFattEl
    {
        /// <summary>
        /// Feature flags are set by ControlloLicenza or VerificaNumeroLicenza from positions 1 to 4
        /// of the decoded string: mLicenza from position 1, m30GG from 2, mLicenzaMultiAz from 3
        /// and mProfessionalPlus from 4.
        /// </summary>
        public bool m30GG;
        public bool mLicenza;
        public bool mLicenzaMultiAz;
        /// <summary>
        /// Holds the eight raw characters from positions 7 to 14 of the decoded string, or is empty
        /// after a failed ControlloLicenza; RestituiscimDataScadenza formats it.
        /// </summary>
        public string mDataScadenza;
        /// <summary>
        /// Holds the last key and GUID read from storage; NLicenza is replaced by the argument
        /// passed to ControlloLicenza when that argument is not empty.
        /// </summary>
        public string NLicenza;
        public string NGUID;
        public bool mProfessionalPlus;

        public bool RestuiscimLicenza()
        {
            return mLicenza;
        }

        public bool RestuiscimLicenzaMultiAz()
        {
            return mLicenzaMultiAz;
        }

        public bool RestuiscimProfessionalPlus()
        {
            return mProfessionalPlus;
        }

        public bool RestuisciM30GG()
        {
            return m30GG;
        }

        /// <summary>
        /// Splits the stored characters 2/2/4 and joins them with slashes; when nothing is stored
        /// or IsDate rejects the result, it falls back to today's date in short format. Example:
        /// "12345678" becomes "12/34/5678", which IsDate rejects, so today's date is returned.
        /// </summary>
        public string RestituiscimDataScadenza()
        {
            string mData;
            mData = mDataScadenza;
            if (Strings.Len(mData) > 0)
            {
                mData = Strings.Mid(mData, 1, 2) + "/" + Strings.Mid(mData, 3, 2) + "/" + Strings.Mid(mData, 5, 4);
            }
            else
            {
                mData = Strings.FormatDateTime(DateAndTime.Now, DateFormat.ShortDate);
            }
            if (Information.IsDate(mData) == false)
            {
                mData = Strings.FormatDateTime(DateAndTime.Now, DateFormat.ShortDate);
            }
            return mData;
        }

        /// <summary>
        /// Resets every flag and the expiry first, so a key that fails any test leaves all of them
        /// false; each failure shows the same message box and returns. A non-empty
        /// GuidProressionalP takes the place of the stored key for this check only and is not
        /// saved.
        /// </summary>
        public void ControlloLicenza(string GuidProressionalP = "")
        {
            string NumeroMacchina;
            string NumeroLicenza;
            string S;
            int i;
            int CifreMancanti;

            mLicenza = false;
            mLicenzaMultiAz = false;
            m30GG = false;
            mProfessionalPlus = false;
            mDataScadenza = "";
            NLicenza = RecuperaLicenza();
            NGUID = RecuperaGUID();
            if (Strings.Len(GuidProressionalP) > 0) NLicenza = GuidProressionalP;
            if (NLicenza != "")
            {
                // Despite the variable name, this holds the machine code here; the variable is
                // reused for the key's decimal value further down.
                NumeroLicenza = CodiceMacchinaRilevato();
                if (NumeroLicenza != "")
                {
                    // The machine code's decimal form is cut to its rightmost 14 digits and, if
                    // shorter, padded with zeros on the right, which scales it up: a 12-digit
                    // value gains two zeros and is multiplied by 100.
                    NumeroMacchina = Hex2Dec(NumeroLicenza);
                    NumeroMacchina = Strings.Right(NumeroMacchina, 14);
                    CifreMancanti = 14 - Strings.Len(NumeroMacchina);
                    for (i = 1; i <= CifreMancanti; i++)
                    {
                        NumeroMacchina = NumeroMacchina + "0";
                    }
                    if (Versioned.IsNumeric(NumeroMacchina) == false)
                    {
                        Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                        return;
                    }
                    if (NLicenza != "")
                    {
                        NumeroLicenza = Hex2Dec(NLicenza);
                        // Multiplying by -1 makes S equal key minus machine minus 12021971, so the
                        // key must exceed the machine value plus that constant for S to be
                        // positive. Example: machine 10000000000000 and key decimal value
                        // 20100024367649 give S = 10100012345678.
                        S = Conversions.ToString((Conversions.ToDouble(NumeroMacchina) + 12021971 - Conversions.ToDouble(NumeroLicenza)) * -1);
                        if (Conversions.ToDouble(S) <= 0)
                        {
                            Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                            return;
                        }
                        // The result must print as exactly 14 characters, so a positive S with
                        // fewer digits is still rejected.
                        if (Strings.Len(S) != 14)
                        {
                            Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                            return;
                        }
                        // Each of the first six positions may hold only a digit outside 2 to 8,
                        // that is 0, 1 or 9; any other digit there rejects the key.
                        for (i = 2; i <= 8; i++)
                        {
                            if (Strings.Mid(S, 1, 1) == Conversions.ToString(i))
                            {
                                Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                                return;
                            }
                            if (Strings.Mid(S, 2, 1) == Conversions.ToString(i))
                            {
                                Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                                return;
                            }
                            if (Strings.Mid(S, 3, 1) == Conversions.ToString(i))
                            {
                                Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                                return;
                            }
                            if (Strings.Mid(S, 4, 1) == Conversions.ToString(i))
                            {
                                Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                                return;
                            }
                            if (Strings.Mid(S, 5, 1) == Conversions.ToString(i))
                            {
                                Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                                return;
                            }
                            if (Strings.Mid(S, 6, 1) == Conversions.ToString(i))
                            {
                                Interaction.MsgBox("Chiave di attivazione licenza non valido. Contattare l'assistenza!", MsgBoxStyle.Critical, "Controllo Licenza");
                                return;
                            }
                        }
                        // Only a "1" turns a flag on, so 0 and 9 in positions 1 to 4 both mean
                        // off; positions 5 and 6 are tested above but not read. With S =
                        // 10100012345678 this sets mLicenza and mLicenzaMultiAz and stores
                        // "12345678".
                        if (Strings.Mid(S, 1, 1) == "1") mLicenza = true;
                        if (Strings.Mid(S, 2, 1) == "1") m30GG = true;
                        if (Strings.Mid(S, 3, 1) == "1") mLicenzaMultiAz = true;
                        if (Strings.Mid(S, 4, 1) == "1") mProfessionalPlus = true;
                        mDataScadenza = Strings.Mid(S, 7, 8);
                    }
                }
            }
        }

        /// <summary>
        /// Runs the same decoding as ControlloLicenza on the stored key only and reports the
        /// outcome as a return value, with no message boxes. It starts from true and only ever sets
        /// flags to true, never clearing them, so values from an earlier check remain. An empty
        /// machine code skips every test and returns true. An empty stored key, a failed numeric
        /// test, a non-positive or non-14-character S, or a digit from 2 to 8 in positions 1 to 6
        /// returns false.
        /// </summary>
        public bool VerificaNumeroLicenza()
        {
            string NumeroMacchina;
            string NumeroLicenza;
            string S;
            int i;
            int CifreMancanti;
            bool Risultato;

            Risultato = true;
            NLicenza = RecuperaLicenza();
            NGUID = RecuperaGUID();
            NumeroLicenza = CodiceMacchinaRilevato();
            if (NumeroLicenza != "")
            {
                NumeroMacchina = Hex2Dec(NumeroLicenza);
                NumeroMacchina = Strings.Right(NumeroMacchina, 14);
                CifreMancanti = 14 - Strings.Len(NumeroMacchina);
                for (i = 1; i <= CifreMancanti; i++)
                {
                    NumeroMacchina = NumeroMacchina + "0";
                }
                if (Versioned.IsNumeric(NumeroMacchina) == false)
                {
                    Risultato = false;
                }
                else
                {
                    if (NLicenza != "")
                    {
                        NumeroLicenza = Hex2Dec(NLicenza);
                        S = Conversions.ToString((Conversions.ToDouble(NumeroMacchina) + 12021971 - Conversions.ToDouble(NumeroLicenza)) * -1);
                        if (Conversions.ToDouble(S) <= 0)
                        {
                            Risultato = false;
                        }
                        else
                        {
                            if (Strings.Len(S) != 14)
                            {
                                Risultato = false;
                            }
                            else
                            {
                                for (i = 2; i <= 8; i++)
                                {
                                    if (Strings.Mid(S, 1, 1) == Conversions.ToString(i))
                                    {
                                        return false;
                                    }
                                    if (Strings.Mid(S, 2, 1) == Conversions.ToString(i))
                                    {
                                        return false;
                                    }
                                    if (Strings.Mid(S, 3, 1) == Conversions.ToString(i))
                                    {
                                        return false;
                                    }
                                    if (Strings.Mid(S, 4, 1) == Conversions.ToString(i))
                                    {
                                        return false;
                                    }
                                    if (Strings.Mid(S, 5, 1) == Conversions.ToString(i))
                                    {
                                        return false;
                                    }
                                    if (Strings.Mid(S, 6, 1) == Conversions.ToString(i))
                                    {
                                        return false;
                                    }
                                }
                                // Uses the same position-to-flag mapping as ControlloLicenza,
                                // applied only after every test has passed.
                                if (Strings.Mid(S, 1, 1) == "1") mLicenza = true;
                                if (Strings.Mid(S, 3, 1) == "1") mLicenzaMultiAz = true;
                                if (Strings.Mid(S, 2, 1) == "1") m30GG = true;
                                if (Strings.Mid(S, 4, 1) == "1") mProfessionalPlus = true;
                                mDataScadenza = Strings.Mid(S, 7, 8);
                            }
                        }
                    }
                    else
                    {
                        Risultato = false;
                    }
                }
            }
            return Risultato;
        }

        /// <summary>
        /// Returns the cached machine code from storage when one exists. Otherwise it reads
        /// ProcessorID through WMI, keeps the value from the last processor returned and caches it,
        /// so later calls reuse it without querying again. WMI errors are swallowed, and a blank
        /// result, or one whose Hex2Dec form is not numeric, is replaced by a fixed fallback code
        /// before caching.
        /// </summary>
        public string CodiceMacchinaRilevato()
        {
            ManagementObjectSearcher mr = new ManagementObjectSearcher("Select * From Win32_Processor");
            string CodiceMacchina1;
            string CodiceMacchina;
            CodiceMacchina = "";
            CodiceMacchina1 = basModulo.LeggiDatoXml("FatturaElettronica", "Codicemacchina");
            if (Strings.Len(CodiceMacchina1) > 0)
            {
                CodiceMacchina = CodiceMacchina1;
            }
            else
            {
                try
                {
                    foreach (ManagementObject Mb in mr.Get())
                    {
                        CodiceMacchina = Conversions.ToString(Mb["ProcessorID"]);
                    }
                }
                catch (Exception)
                {
                }
                if (Strings.Len(Strings.Trim(CodiceMacchina)) == 0) CodiceMacchina = "1F8BFBFF000206C2";
                if (Versioned.IsNumeric(Hex2Dec(CodiceMacchina)) == false) CodiceMacchina = "1F8BFBFF000206C2";
                // Because the value is written back here, a later hardware change does not alter
                // the code until the stored entry is cleared.
                basModulo.ScriviDatoXml("FatturaElettronica", "Codicemacchina", CodiceMacchina);
            }
            return CodiceMacchina;
        }

        /// <summary>
        /// Builds the value one character at a time from the left: it multiplies by 16, then adds
        /// the character's position in "0123456789ABCDEF" minus one. The lookup is case-sensitive,
        /// so a lowercase letter or any other unlisted character adds -1. Example: "1F" gives
        /// 0*16+1 = 1, then 1*16+15 = 31.
        /// </summary>
        private string Hex2Dec(object numero)
        {
            // Converte un valore Esadecimale in un valore decimale
            int i;
            int lunghezza;
            string temp;
            object retval;
            retval = 0;
            lunghezza = Strings.Len(numero);
            for (i = 1; i <= lunghezza; i++)
            {
                retval = Operators.MultiplyObject(retval, 16);
                temp = Strings.Mid(Conversions.ToString(numero), i, 1);
                retval = Operators.SubtractObject(Operators.AddObject(retval, Strings.InStr("0123456789ABCDEF", temp, CompareMethod.Binary)), 1);
            }
            return Conversions.ToString(retval);
        }

        /// <summary>
        /// SalvaGUID and SalvaLicenza write through basModulo to the same entries that RecuperaGUID
        /// and RecuperaLicenza read back.
        /// </summary>
        public void SalvaGUID(string GUID)
        {

            basModulo.ScriviDatoXml("FatturaElettronica", "GUID", GUID);
        }

        public void SalvaLicenza(string Licenza)
        {
            basModulo.ScriviDatoXml("FatturaElettronica", "Licenza", Licenza);
        }

        public string RecuperaGUID()
        {
            return basModulo.LeggiDatoXml("FatturaElettronica", "GUID");
        }

        public string RecuperaLicenza()
        {
            return basModulo.LeggiDatoXml("FatturaElettronica", "Licenza");
        }

    }
}
