/*
 * Builds one text script for a payroll receipt by filling lookup-keyed templates with values from
 * the single row returned by FillRecibo12SAT and from the lists in the NominaEntity.
 * BuildNomina12String writes an opening, then a column list shared by all records, then one record
 * per subcontract, deduction, perception, overtime entry, retirement or severance block, other
 * payment and disability, and finally a closing line. Each record is AppendReciboRecord's output
 * followed by five value groups and a terminator line, so its values line up slot for slot with
 * the 103 names in the column list. Every template and column name comes from StringLookup.wk, and
 * string values pass through SqlText, which doubles single quotes. Null string properties on the
 * passed entities are replaced with empty strings, so the caller's objects are changed.
 */
using System;
using System.Data;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using CFDLib.Entities.Complementos.Nomina12;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Returns the script as one string and runs nothing itself. ComprobanteHeaderTableName is
        /// used only in the column list, while gReciboSATTablename appears in the opening, the
        /// column list and the closing line.
        /// </summary>
        public string BuildNomina12String(CLS_gMaestraInfo MaestraInfo, string ComprobanteHeaderTableName, NominaEntity Nomina12 = null, string gReciboSATTablename = "", Comprobante ComprobanteNomina = null)
        {
            string _mainTableName;
            CLS_ReciboSAT_DAL dal = new CLS_ReciboSAT_DAL();
            // Only Rows[0] is read, so an empty table makes the indexer throw before any text is
            // written. Every value not taken from Nomina12 comes from this row through
            // ReciboColumn, so its string cells already have their quotes doubled.
            DataRow row = dal.FillRecibo12SAT(Nomina12, ComprobanteNomina, MaestraInfo.uuid).Rows[0];
            StringBuilder _finalScript = new StringBuilder();

            _finalScript.AppendLine(StringLookup.wk(996579601));
            // The opening pairs the receipt table name with one column name and that column's
            // value from the row.
            _finalScript.AppendLine(FormatLookup(996579621, gReciboSATTablename, StringLookup.wk(996474011), ReciboColumn(row, 996474011)));

            //Agregar registros a las tablas SAT
            StringBuilder ColumnListString = new StringBuilder();
            // The list is built once and reused, because AppendReciboRecord embeds its full text
            // in every record. After three header lines it holds 10 names in five-slot groups, 90
            // in fifteen six-slot groups and 3 in the last group, 103 in all. That matches the 76
            // values AppendReciboRecord writes plus the 27 each caller writes after it.
            ColumnListString.AppendLine(FormatLookup(996580033, StringLookup.wk(996423436)));
            ColumnListString.AppendLine(FormatLookup(996579913, ComprobanteHeaderTableName));
            ColumnListString.AppendLine(FormatLookup(996577612, gReciboSATTablename));
            ColumnListString.Append(FormatLookup(996579878, ReciboColumnNames(996471647, 996471627, 996471671, 996471648, 996471563)));
            ColumnListString.Append(FormatLookup(996579878, ReciboColumnNames(996471605, 996474079, 996441907, 996474056, 996474097)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474011, 996473990, 996468165, 996474035, 996473951, 996473929)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996473973, 996442046, 996473952, 996473867, 996473897, 996474321)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474364, 996474340, 996474254, 996441997, 996474300, 996474278)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474201, 996474239, 996474214, 996474130, 996474173, 996474157)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474579, 996474565, 996474601, 996474516, 996474496, 996474541)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996429512, 996474458, 996474439, 996474487, 996474472, 996474386)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474372, 996474418, 996474401, 996474827, 996474876, 996474861)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474782, 996474767, 996474807, 996474787, 996474700, 996474738)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996474655, 996474624, 996474662, 996473038, 996473080, 996473060)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996472969, 996473010, 996472926, 996441858, 996472907, 996472946)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996429560, 996472860, 996472892, 996472864, 996473288, 996473332)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996473235, 996473275, 996473252, 996473168, 996473207, 996473119)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996473089, 996473125, 996473544, 996473580, 996473483, 996473523)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996473430, 996473470, 996473440, 996473344, 996473384, 996473803)));
            ColumnListString.Append(FormatLookup(996580299, ReciboColumnNames(996473835, 996473741, 996473773, 996473684, 996473715, 996473618)));
            ColumnListString.Append(FormatLookup(996574010, ReciboColumnNames(996473656, 996459731, 996459769)));

            // Each subcontract gives one record. RfcLabora takes the slot where other kinds pass
            // the row's value for key 996471563, and 0 takes the sub-type slot. PorcentajeTiempo
            // replaces the row value that other kinds put second in the second group.
            if (Nomina12.Receptor.SubContrataciones != null && Nomina12.Receptor.SubContrataciones.Count > 0)
            {
                foreach (SubContratacionEntity subContratacion in Nomina12.Receptor.SubContrataciones)
                {
                    if (subContratacion.RfcLabora == null)
                    {
                        // The entity itself is changed, so the caller later sees an empty string
                        // instead of null.
                        subContratacion.RfcLabora = string.Empty;
                    }
                    AppendReciboRecord(_finalScript, ColumnListString, row, subContratacion.RfcLabora, string.Empty, string.Empty,
                        string.Empty, string.Empty, ReciboColumn(row, 996474364), string.Empty, string.Empty, string.Empty,
                        0, ReciboColumn(row, 996473332));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, ReciboColumn(row, 996473252), ReciboColumn(row, 996473168), ReciboColumn(row, 996473207), ReciboColumn(row, 996473119)));
                    _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), subContratacion.PorcentajeTiempo, 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.AppendLine(FormatLookup(996574010, 0, 0, 0));
                    _finalScript.AppendLine(StringLookup.wk(996580150));
                }
            }

            // Deduction records put TipoDeduccion in the tipo slot with a looked-up record type,
            // and Importe in the second slot of the last three-value group.
            if (Nomina12.Deducciones != null && Nomina12.Deducciones.Deducciones.Count > 0)
            {
                foreach (DeduccionEntity deduccion in Nomina12.Deducciones.Deducciones)
                {
                    if (deduccion.TipoDeduccion == null)
                    {
                        deduccion.TipoDeduccion = string.Empty;
                    }
                    if (deduccion.Concepto == null)
                    {
                        deduccion.Concepto = string.Empty;
                    }
                    if (deduccion.Clave == null)
                    {
                        deduccion.Clave = string.Empty;
                    }
                    // The argument order follows AppendReciboRecord's parameters: the three empty
                    // strings after the row value fill tipoOtroPago, claveOtroPago and
                    // conceptoOtroPago.
                    AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), string.Empty, string.Empty,
                        deduccion.TipoDeduccion, StringLookup.wk(996436881), ReciboColumn(row, 996474364), deduccion.Concepto, deduccion.Clave, string.Empty,
                        ReciboColumn(row, 996472907), ReciboColumn(row, 996473332));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, ReciboColumn(row, 996473252), ReciboColumn(row, 996473168), ReciboColumn(row, 996473207), ReciboColumn(row, 996473119)));
                    _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.AppendLine(FormatLookup(996574010, 0, deduccion.Importe, 0));
                    _finalScript.AppendLine(StringLookup.wk(996580150));
                }
            }

            if (Nomina12.Percepciones != null && Nomina12.Percepciones.Percepciones.Count > 0)
            {
                foreach (PercepcionEntity percepcion in Nomina12.Percepciones.Percepciones)
                {
                    // Both stay zero unless AccionesOTitulos is present. They are reused by this
                    // perception's overtime records below.
                    decimal valorMercado = default(decimal);
                    decimal precioAlOtorgarse = default(decimal);
                    if (percepcion.Concepto == null)
                    {
                        percepcion.Concepto = string.Empty;
                    }
                    if (percepcion.Clave == null)
                    {
                        percepcion.Clave = string.Empty;
                    }
                    if (percepcion.AccionesOTitulos != null)
                    {
                        valorMercado = percepcion.AccionesOTitulos.ValorMercado;
                        precioAlOtorgarse = percepcion.AccionesOTitulos.PrecioAlOtorgarse;
                    }
                    // A null or empty TipoPercepcion is passed as empty here without changing the
                    // entity, unlike Concepto and Clave above.
                    AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), string.Empty, string.Empty,
                        string.IsNullOrEmpty(percepcion.TipoPercepcion) ? string.Empty : percepcion.TipoPercepcion, StringLookup.wk(996420990),
                        ReciboColumn(row, 996474364), percepcion.Concepto, percepcion.Clave, string.Empty,
                        ReciboColumn(row, 996472907), ReciboColumn(row, 996473332));
                    // ImporteGravado and ImporteExento fill the first two slots, which the other
                    // record kinds set to zero.
                    _finalScript.Append(FormatLookup(996580299, percepcion.ImporteGravado, percepcion.ImporteExento, 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), valorMercado, precioAlOtorgarse, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.AppendLine(FormatLookup(996574010, 0, 0, 0));
                    _finalScript.AppendLine(StringLookup.wk(996580150));

                    // Each overtime entry adds a record right after its perception's record.
                    // TipoHoras takes the firstDetail slot and ImportePagado replaces the row's
                    // value in the last slot AppendReciboRecord writes. HorasExtra and Dias go
                    // into the third and fifth slots of the next group, for example (gravado,
                    // exento, 3, 0, 2, 0).
                    if (percepcion.HorasExtra != null)
                    {
                        foreach (HorasExtraEntity horasExtra in percepcion.HorasExtra)
                        {
                            if (horasExtra.TipoHoras == null)
                            {
                                horasExtra.TipoHoras = string.Empty;
                            }
                            AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), string.Empty, string.Empty,
                                string.IsNullOrEmpty(percepcion.TipoPercepcion) ? string.Empty : percepcion.TipoPercepcion, StringLookup.wk(996425109),
                                horasExtra.TipoHoras, percepcion.Concepto, percepcion.Clave, string.Empty,
                                ReciboColumn(row, 996472907), horasExtra.ImportePagado);
                            _finalScript.Append(FormatLookup(996580299, percepcion.ImporteGravado, percepcion.ImporteExento, horasExtra.HorasExtra, 0, horasExtra.Dias, 0));
                            _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), valorMercado, precioAlOtorgarse, 0, 0));
                            _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                            _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                            _finalScript.AppendLine(FormatLookup(996574010, 0, 0, 0));
                            _finalScript.AppendLine(StringLookup.wk(996580150));
                        }
                    }

                    // The reference check against First() ties this block to the first perception.
                    // It is written once, after that perception's record and its overtime records.
                    // If the same instance occurs again later in the list, the block is written
                    // again.
                    if (Nomina12.Percepciones.JubilacionPensionRetiro != null && ReferenceEquals(percepcion, Nomina12.Percepciones.Percepciones.First()))
                    {
                        var jubilacion = Nomina12.Percepciones.JubilacionPensionRetiro;
                        if (percepcion.TipoPercepcion == null)
                        {
                            percepcion.TipoPercepcion = string.Empty;
                        }
                        if (percepcion.Concepto == null)
                        {
                            percepcion.Concepto = string.Empty;
                        }
                        if (percepcion.Clave == null)
                        {
                            percepcion.Clave = string.Empty;
                        }
                        // TotalUnaExhibicion and TotalParcialidad fill the last two slots of the
                        // second group. MontoDiario and the two income amounts fill the first
                        // three slots of the third group.
                        decimal totalUnaExhibicion = jubilacion.TotalUnaExhibicion;
                        decimal totalParcialidad = jubilacion.TotalParcialidad;
                        decimal montoDiario = jubilacion.MontoDiario;
                        decimal ingresoAcumulable = jubilacion.IngresoAcumulable;
                        decimal ingresoNoAcumulable = jubilacion.IngresoNoAcumulable;
                        AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), string.Empty, string.Empty,
                            percepcion.TipoPercepcion, StringLookup.wk(996425117), ReciboColumn(row, 996474364), percepcion.Concepto, percepcion.Clave, string.Empty,
                            ReciboColumn(row, 996472907), ReciboColumn(row, 996473332));
                        _finalScript.Append(FormatLookup(996580299, 0, 0, ReciboColumn(row, 996473252), ReciboColumn(row, 996473168), ReciboColumn(row, 996473207), ReciboColumn(row, 996473119)));
                        _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), 0, 0, totalUnaExhibicion, totalParcialidad));
                        _finalScript.Append(FormatLookup(996580299, montoDiario, ingresoAcumulable, ingresoNoAcumulable, 0, 0, 0));
                        _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                        _finalScript.AppendLine(FormatLookup(996574010, 0, 0, 0));
                        _finalScript.AppendLine(StringLookup.wk(996580150));
                    }

                    // Severance is also tied to the first perception. When both blocks exist, the
                    // retirement record comes first, and here Concepto and Clave are passed as
                    // empty strings.
                    if (Nomina12.Percepciones.SeparacionIndemnizacion != null && ReferenceEquals(percepcion, Nomina12.Percepciones.Percepciones.First()))
                    {
                        var separacion = Nomina12.Percepciones.SeparacionIndemnizacion;
                        if (percepcion.TipoPercepcion == null)
                        {
                            percepcion.TipoPercepcion = string.Empty;
                        }
                        decimal totalPagado = separacion.TotalPagado;
                        int numAñosServicio = separacion.NumAñosServicio;
                        decimal ultimoSueldoMensOrd = separacion.UltimoSueldoMensOrd;
                        decimal ingresoAcumulable = separacion.IngresoAcumulable;
                        decimal ingresoNoAcumulable = separacion.IngresoNoAcumulable;
                        AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), string.Empty, string.Empty,
                            percepcion.TipoPercepcion, StringLookup.wk(996425173), ReciboColumn(row, 996474364), string.Empty, string.Empty, string.Empty,
                            ReciboColumn(row, 996472907), ReciboColumn(row, 996473332));
                        // Unlike the other kinds, the third slot is zero here instead of the row's
                        // value.
                        _finalScript.Append(FormatLookup(996580299, 0, 0, 0, ReciboColumn(row, 996473168), ReciboColumn(row, 996473207), ReciboColumn(row, 996473119)));
                        _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), 0, 0, 0, 0));
                        // TotalPagado, NumAñosServicio and UltimoSueldoMensOrd take the last three
                        // slots of the third group. The two income amounts open the fourth group.
                        _finalScript.Append(FormatLookup(996580299, 0, 0, 0, totalPagado, numAñosServicio, ultimoSueldoMensOrd));
                        _finalScript.AppendLine(FormatLookup(996580299, ingresoAcumulable, ingresoNoAcumulable, 0, 0, 0, 0));
                        _finalScript.AppendLine(FormatLookup(996574010, 0, 0, 0));
                        _finalScript.AppendLine(StringLookup.wk(996580150));
                    }
                }
            }

            // Other payments carry TipoOtroPago, Clave and Concepto in their own slots, and leave
            // tipo, concepto and clave empty.
            if (Nomina12.OtrosPagos != null && Nomina12.OtrosPagos.Count > 0)
            {
                foreach (OtroPagoEntity otroPago in Nomina12.OtrosPagos)
                {
                    // These stay zero, and año stays 0, when SubsidioAlEmpleo or
                    // CompensacionSaldosAFavor is absent.
                    decimal subsidioCausado = default(decimal);
                    decimal remanenteSalFav = default(decimal);
                    decimal saldoAFavor = default(decimal);
                    int año = 0;
                    if (otroPago.TipoOtroPago == null)
                    {
                        otroPago.TipoOtroPago = string.Empty;
                    }
                    if (otroPago.Clave == null)
                    {
                        otroPago.Clave = string.Empty;
                    }
                    if (otroPago.Concepto == null)
                    {
                        otroPago.Concepto = string.Empty;
                    }
                    if (otroPago.SubsidioAlEmpleo != null)
                    {
                        subsidioCausado = otroPago.SubsidioAlEmpleo.SubsidioCausado;
                    }
                    if (otroPago.CompensacionSaldosAFavor != null)
                    {
                        año = otroPago.CompensacionSaldosAFavor.Año;
                        remanenteSalFav = otroPago.CompensacionSaldosAFavor.RemanenteSalFav;
                        saldoAFavor = otroPago.CompensacionSaldosAFavor.SaldoAFavor;
                    }
                    AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), otroPago.TipoOtroPago, otroPago.Clave,
                        string.Empty, StringLookup.wk(996539423), ReciboColumn(row, 996474364), string.Empty, string.Empty, otroPago.Concepto,
                        ReciboColumn(row, 996472907), ReciboColumn(row, 996473332));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, ReciboColumn(row, 996473252), ReciboColumn(row, 996473168), ReciboColumn(row, 996473207), ReciboColumn(row, 996473119)));
                    _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    // Importe, SubsidioCausado and Año fill the third, fourth and sixth slots of
                    // the fourth group. RemanenteSalFav and SaldoAFavor then open the last group.
                    _finalScript.Append(FormatLookup(996580299, 0, 0, otroPago.Importe, subsidioCausado, 0, año));
                    _finalScript.AppendLine(FormatLookup(996574010, remanenteSalFav, saldoAFavor, 0));
                    _finalScript.AppendLine(StringLookup.wk(996580150));
                }
            }

            // Disability records pass 0 as conceptoOtroPago and TipoIncapacidad as subType. Each
            // kind uses its own slot in the last group: deduction Importe second, other-payment
            // amounts first and second, ImporteMonetario third.
            if (Nomina12.Incapacidades != null && Nomina12.Incapacidades.Count > 0)
            {
                foreach (IncapacidadEntity incapacidad in Nomina12.Incapacidades)
                {
                    if (incapacidad.TipoIncapacidad == null)
                    {
                        incapacidad.TipoIncapacidad = string.Empty;
                    }
                    AppendReciboRecord(_finalScript, ColumnListString, row, ReciboColumn(row, 996471563), string.Empty, string.Empty,
                        string.Empty, StringLookup.wk(996420982), ReciboColumn(row, 996474364), string.Empty, string.Empty, 0,
                        incapacidad.TipoIncapacidad, ReciboColumn(row, 996473332));
                    // DiasIncapacidad replaces the row value in the fourth slot, where the other
                    // kinds pass the row's value for key 996473168.
                    _finalScript.Append(FormatLookup(996580299, 0, 0, ReciboColumn(row, 996473252), incapacidad.DiasIncapacidad, ReciboColumn(row, 996473207), ReciboColumn(row, 996473119)));
                    _finalScript.Append(FormatLookup(996580299, ReciboColumn(row, 996473089), ReciboColumn(row, 996473125), 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.Append(FormatLookup(996580299, 0, 0, 0, 0, 0, 0));
                    _finalScript.AppendLine(FormatLookup(996574010, 0, 0, incapacidad.ImporteMonetario));
                    _finalScript.AppendLine(StringLookup.wk(996580150));
                }
            }

            // The builder reuses this object's connection string to resolve a header table name
            // and its book id.
            var queryBuilder = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            queryBuilder.GetHeaderTableName(StringLookup.wk(996425505));
            // _mainTableName feeds both the book id lookup and the closing line.
            _mainTableName = queryBuilder.GetHeaderTableName(StringLookup.wk(996428319));
            var comprobanteBookId = queryBuilder.GetBookIdbyTableName(_mainTableName);
            // The closing line carries the receipt table, the main table, its book id, and the
            // escaped ClaveNomina and uuid.
            _finalScript.AppendLine(FormatLookup(996593521, gReciboSATTablename, _mainTableName, comprobanteBookId, SqlText(MaestraInfo.ClaveNomina), SqlText(MaestraInfo.uuid)));

            return _finalScript.ToString();
        }

        /// <summary>
        /// Writes the header and the first 76 values of one record in groups that match the column
        /// list by position. Most slots come from the row, and the parameters replace the row at
        /// fixed slots. For example, the fifth slot of the first group is the column keyed
        /// 996471563: most callers pass that row value, while subcontract records pass RfcLabora.
        /// </summary>
        private static void AppendReciboRecord(StringBuilder script, StringBuilder columnList, DataRow row,
            object rfcLabora, object tipoOtroPago, object claveOtroPago, object tipo, object recordType,
            object firstDetail, object concepto, object clave, object conceptoOtroPago, object subType, object importePagado)
        {
            // Each parameter goes through SqlText, and non-string arguments such as 0 or decimals
            // pass through unchanged.
            rfcLabora = SqlText(rfcLabora);
            tipoOtroPago = SqlText(tipoOtroPago);
            claveOtroPago = SqlText(claveOtroPago);
            tipo = SqlText(tipo);
            recordType = SqlText(recordType);
            firstDetail = SqlText(firstDetail);
            concepto = SqlText(concepto);
            clave = SqlText(clave);
            conceptoOtroPago = SqlText(conceptoOtroPago);
            subType = SqlText(subType);
            importePagado = SqlText(importePagado);
            // The header line combines the full column list text with the current user's initials,
            // which are quote-doubled.
            script.AppendLine(FormatLookup(996580332, columnList.ToString(), SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)));
            script.Append(FormatLookup(996580268, ReciboColumn(row, 996471647), ReciboColumn(row, 996471627), ReciboColumn(row, 996471671), ReciboColumn(row, 996471648), rfcLabora));
            // tipoOtroPago and claveOtroPago take the first two slots, where the column list names
            // keys 996471605 and 996474079.
            script.Append(FormatLookup(996580268, tipoOtroPago, claveOtroPago, ReciboColumn(row, 996441907), ReciboColumn(row, 996474056), ReciboColumn(row, 996474097)));
            script.Append(FormatLookup(996481745, ReciboColumn(row, 996474011), ReciboColumn(row, 996473990), ReciboColumn(row, 996468165), ReciboColumn(row, 996474035), ReciboColumn(row, 996473951), ReciboColumn(row, 996473929)));
            // The first slot is always an empty string, and tipo and recordType take the fourth
            // and fifth slots.
            script.Append(FormatLookup(996481745, string.Empty, ReciboColumn(row, 996442046), ReciboColumn(row, 996473952), tipo, recordType, ReciboColumn(row, 996474321)));
            // firstDetail takes the slot named by key 996474364. Callers pass that row value,
            // except overtime, which passes TipoHoras.
            script.Append(FormatLookup(996481745, firstDetail, ReciboColumn(row, 996474340), ReciboColumn(row, 996474254), ReciboColumn(row, 996441997), ReciboColumn(row, 996474300), ReciboColumn(row, 996474278)));
            script.Append(FormatLookup(996481745, ReciboColumn(row, 996474201), ReciboColumn(row, 996474239), ReciboColumn(row, 996474214), ReciboColumn(row, 996474130), ReciboColumn(row, 996474173), ReciboColumn(row, 996474157)));
            script.Append(FormatLookup(996481745, ReciboColumn(row, 996474579), ReciboColumn(row, 996474565), ReciboColumn(row, 996474601), ReciboColumn(row, 996474516), ReciboColumn(row, 996474496), ReciboColumn(row, 996474541)));
            script.Append(FormatLookup(996481745, ReciboColumn(row, 996429512), ReciboColumn(row, 996474458), ReciboColumn(row, 996474439), ReciboColumn(row, 996474487), ReciboColumn(row, 996474472), ReciboColumn(row, 996474386)));
            // concepto and clave take the first and fourth slots. The fifth is always empty, and
            // the sixth is the row value turned into a string.
            script.Append(FormatLookup(996481745, concepto, ReciboColumn(row, 996474418), ReciboColumn(row, 996474401), clave, string.Empty, ReciboColumn(row, 996474861).ToString()));
            // The last slot is a date cell formatted by ReciboDateColumn, so it is not
            // quote-doubled.
            script.Append(FormatLookup(996481745, ReciboColumn(row, 996474782), ReciboColumn(row, 996474767), ReciboColumn(row, 996474807), ReciboColumn(row, 996474787), conceptoOtroPago, ReciboDateColumn(row, 996474738)));
            // Three formatted date columns are followed by two zeros and a fixed lookup text.
            script.Append(FormatLookup(996580167, ReciboDateColumn(row, 996474655), ReciboDateColumn(row, 996474624), ReciboDateColumn(row, 996474662), 0, 0, StringLookup.wk(996580194)));
            // Fixed lookup text, 0 and 1 occupy the first three slots, and subType goes in the
            // fifth.
            script.Append(FormatLookup(996580299, StringLookup.wk(996580107), 0, 1, ReciboColumn(row, 996441858), subType, ReciboColumn(row, 996472946)));
            // importePagado fills the last slot. Callers pass the row's own value for that column,
            // except overtime, which passes ImportePagado.
            script.Append(FormatLookup(996580299, ReciboColumn(row, 996429560), ReciboColumn(row, 996472860), ReciboColumn(row, 996472892), ReciboColumn(row, 996472864), ReciboColumn(row, 996473288), importePagado));
        }

        /// <summary>
        /// Looks the column name up by key and returns the cell with quotes doubled if it is a
        /// string. DBNull, numbers and dates come back unchanged. A name that the table lacks makes
        /// the DataRow indexer throw ArgumentException.
        /// </summary>
        private static object ReciboColumn(DataRow row, int nameKey)
        {
            return SqlText(row[StringLookup.wk(nameKey)]);
        }

        /// <summary>
        /// Only strings change: O'Neil becomes O''Neil. Null and any non-string value are returned
        /// as they are.
        /// </summary>
        private static object SqlText(object value)
        {
            string text = value as string;
            return text == null ? value : text.Replace("'", "''");
        }

        /// <summary>
        /// A DBNull or non-date cell makes Convert.ToDateTime throw. The layout comes from a
        /// looked-up format string and uses the current culture.
        /// </summary>
        private static string ReciboDateColumn(DataRow row, int nameKey)
        {
            return Convert.ToDateTime(row[StringLookup.wk(nameKey)]).ToString(StringLookup.wk(996439066));
        }

        /// <summary>
        /// Maps keys to names in the given order. The resulting object array binds as
        /// FormatLookup's params array, so each name fills its own placeholder.
        /// </summary>
        private static object[] ReciboColumnNames(params int[] nameKeys)
        {
            return nameKeys.Select(key => (object)StringLookup.wk(key)).ToArray();
        }

        /// <summary>
        /// string.Format uses the current culture for decimals and dates. It throws FormatException
        /// when the template refers to more placeholders than values were passed.
        /// </summary>
        private static string FormatLookup(int formatKey, params object[] values)
        {
            return string.Format(StringLookup.wk(formatKey), values);
        }
    }
}
