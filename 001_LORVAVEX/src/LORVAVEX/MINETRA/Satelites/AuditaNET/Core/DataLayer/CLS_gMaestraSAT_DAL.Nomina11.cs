/*
 * Builds the text of a SQL script that records one payroll receipt (nomina 1.1) in the receipt
 * table. It writes one statement for each deduction, perception, overtime entry and incapacity.
 * The receipt's general data comes as a single DataRow from CLS_ReciboSAT_DAL.FillRecibo11SAT, and
 * EscaparTextoFila doubles its single quotes once, before any text is written. Each statement
 * starts with the same prefix of names, kept in SubBuilder. After the prefix come values taken
 * from that row, slot for slot, with the item's own fields put into a few slots. The script ends
 * with one statement built from the eBook header table name and book id found through CLS_MAESTRA.
 * FormatearFecha and TextoSql shape single values as they are written.
 */
using System;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using CFDLib.Entities;
using LORVAVEX.PROCNASA;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region Agregar apartir de AW

        #region Generar String  Nomina11

        /// <summary>
        /// Construye los comandos para la insercion de Recibo11 y un recibo11 en la rminetra
        /// </summary>
        /// <param name="MaestraInfo">Informacion de maestra</param>
        /// <param name="ComprobanteHeaderTableName">Header table name</param>
        /// <param name="Nomina11">Entidad de la nomina</param>
        /// <param name="gReciboSATTablename">Header</param>
        /// <param name="ComprobanteNomina">entidad nomina auditanet</param>
        /// <returns>String que contiene los comandos de inserccion</returns>
        public string BuildNomina11String(CLS_gMaestraInfo MaestraInfo, string ComprobanteHeaderTableName, NominaEntity Nomina11 = null, string gReciboSATTablename = "", Comprobante ComprobanteNomina = null)
        {
            // Buffer collects the whole script that is returned. SubBuilder holds only the shared
            // prefix, which is built once and copied into every statement.
            StringBuilder Buffer = new StringBuilder();
            StringBuilder SubBuilder = new StringBuilder();
            // A new CLS_ReciboSAT_DAL is created for this call. It is used only to produce the
            // receipt's general row.
            CLS_ReciboSAT_DAL nomina11dal = new CLS_ReciboSAT_DAL();
            // Only the first row of the filled table is used, and any further rows are ignored. If
            // the table comes back empty, Rows[0] throws IndexOutOfRangeException before anything
            // is written.
            DataRow Nomina11GeneralRow = nomina11dal.FillRecibo11SAT(Nomina11, ComprobanteNomina, MaestraInfo.uuid).Rows[0];
            // Escaping happens here, once, for every text column of the row. Row values read later
            // must therefore not go through TextoSql again, or their quotes would be doubled
            // twice. Entity fields are not covered by this step, so they are wrapped in TextoSql
            // where they are written.
            EscaparTextoFila(Nomina11GeneralRow);

            // The script opens with two lines. The first is a fixed text. The second combines the
            // receipt table name, the literal "UUID" and the row's UUID value, which has already
            // been escaped.
            Buffer.AppendLine(StringLookup.wk(996579601));
            Buffer.AppendLine(string.Format(StringLookup.wk(996579621), gReciboSATTablename, "UUID", Nomina11GeneralRow["UUID"]));

            // The prefix begins with three lines: a fixed lookup, then the comprobante header
            // table name, then the receipt table name. The name lists that follow use Append, so
            // they run on without line breaks.
            SubBuilder.AppendLine(string.Format(StringLookup.wk(996580033), StringLookup.wk(996423436)));
            SubBuilder.AppendLine(string.Format(StringLookup.wk(996579913), ComprobanteHeaderTableName));
            SubBuilder.AppendLine(string.Format(StringLookup.wk(996577612), gReciboSATTablename));
            // The name list has 103 entries in all: two groups of 5, fifteen groups of 6 and one
            // group of 3. Each value block below reads the row with these same keys, in the same
            // order and with the same group sizes. A name added, removed or moved here must be
            // changed at the same position in all four value blocks, or names and values will no
            // longer line up.
            SubBuilder.Append(string.Format(StringLookup.wk(996579878), StringLookup.wk(996471647), StringLookup.wk(996471627), StringLookup.wk(996471671), StringLookup.wk(996471648), StringLookup.wk(996471563)));
            SubBuilder.Append(string.Format(StringLookup.wk(996579878), StringLookup.wk(996471605), StringLookup.wk(996474079), StringLookup.wk(996441907), StringLookup.wk(996474056), StringLookup.wk(996474097)));
            // "UUID" is written as a literal, both here and where the value blocks read the row.
            // It is the same column that the opening line uses.
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), "UUID", StringLookup.wk(996473990), StringLookup.wk(996468165), StringLookup.wk(996474035), StringLookup.wk(996473951), StringLookup.wk(996473929)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996473973), StringLookup.wk(996442046), StringLookup.wk(996473952), StringLookup.wk(996473867), StringLookup.wk(996473897), StringLookup.wk(996474321)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996474364), StringLookup.wk(996474340), StringLookup.wk(996474254), StringLookup.wk(996441997), StringLookup.wk(996474300), StringLookup.wk(996474278)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996474201), StringLookup.wk(996474239), StringLookup.wk(996474214), StringLookup.wk(996474130), StringLookup.wk(996474173), StringLookup.wk(996474157)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996474579), StringLookup.wk(996474565), StringLookup.wk(996474601), StringLookup.wk(996474516), StringLookup.wk(996474496), StringLookup.wk(996474541)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996429512), StringLookup.wk(996474458), StringLookup.wk(996474439), StringLookup.wk(996474487), StringLookup.wk(996474472), StringLookup.wk(996474386)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996474372), StringLookup.wk(996474418), StringLookup.wk(996474401), StringLookup.wk(996474827), StringLookup.wk(996474876), StringLookup.wk(996474861)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996474782), StringLookup.wk(996474767), StringLookup.wk(996474807), StringLookup.wk(996474787), StringLookup.wk(996474700), StringLookup.wk(996474738)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996474655), StringLookup.wk(996474624), StringLookup.wk(996474662), StringLookup.wk(996473038), StringLookup.wk(996473080), StringLookup.wk(996473060)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996472969), StringLookup.wk(996473010), StringLookup.wk(996472926), StringLookup.wk(996441858), StringLookup.wk(996472907), StringLookup.wk(996472946)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996429560), StringLookup.wk(996472860), StringLookup.wk(996472892), StringLookup.wk(996472864), StringLookup.wk(996473288), StringLookup.wk(996473332)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996473235), StringLookup.wk(996473275), StringLookup.wk(996473252), StringLookup.wk(996473168), StringLookup.wk(996473207), StringLookup.wk(996473119)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996473089), StringLookup.wk(996473125), StringLookup.wk(996473544), StringLookup.wk(996473580), StringLookup.wk(996473483), StringLookup.wk(996473523)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996473430), StringLookup.wk(996473470), StringLookup.wk(996473440), StringLookup.wk(996473344), StringLookup.wk(996473384), StringLookup.wk(996473803)));
            SubBuilder.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996473835), StringLookup.wk(996473741), StringLookup.wk(996473773), StringLookup.wk(996473684), StringLookup.wk(996473715), StringLookup.wk(996473618)));
            // The last group holds three names. Every value block closes with three zeros in the
            // matching slots.
            SubBuilder.Append(string.Format(StringLookup.wk(996574010), StringLookup.wk(996473656), StringLookup.wk(996459731), StringLookup.wk(996459769)));

            // Deductions are written first. The block runs only when the container exists and its
            // list has at least one item. With two deductions, two statements are written, each
            // followed by GO.
            if (Nomina11.DeduccionesEntity != null)
                if (Nomina11.DeduccionesEntity.DeduccionEntity.Count > 0)
                {
                    foreach (var deduccionEntity in Nomina11.DeduccionesEntity.DeduccionEntity)
                    {

                        // Null text fields are replaced with empty strings. The new values are
                        // written back into the caller's entity objects, so the change can be seen
                        // after this method returns.
                        if (deduccionEntity.TipoDeduccion == null)
                            deduccionEntity.TipoDeduccion = string.Empty;
                        if (deduccionEntity.Concepto == null)
                            deduccionEntity.Concepto = string.Empty;
                        if (deduccionEntity.Clave == null)
                            deduccionEntity.Clave = string.Empty;

                        // Every statement starts with the SubBuilder prefix plus the Iniciales of
                        // GLOBAL.gUsuario. AppendLine places the values on the next line. The
                        // value groups below use Append, so the 103 values form one run of text.
                        Buffer.AppendLine(string.Format(StringLookup.wk(996580332), SubBuilder.ToString(), GLOBAL.gUsuario.Iniciales));
                        // The first group of five copies row values for the first five keys of the
                        // name list, using a different template from the one used for the names.
                        Buffer.Append(string.Format(StringLookup.wk(996580268), Nomina11GeneralRow[StringLookup.wk(996471647)], Nomina11GeneralRow[StringLookup.wk(996471627)], Nomina11GeneralRow[StringLookup.wk(996471671)], Nomina11GeneralRow[StringLookup.wk(996471648)], Nomina11GeneralRow[StringLookup.wk(996471563)]));
                        // The second group of five leaves its first two slots empty, where the
                        // name list has keys 996471605 and 996474079. The other three slots copy
                        // row values.
                        Buffer.Append(string.Format(StringLookup.wk(996580268), string.Empty, string.Empty, Nomina11GeneralRow[StringLookup.wk(996441907)], Nomina11GeneralRow[StringLookup.wk(996474056)], Nomina11GeneralRow[StringLookup.wk(996474097)]));
                        Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow["UUID"], Nomina11GeneralRow[StringLookup.wk(996473990)], Nomina11GeneralRow[StringLookup.wk(996468165)], Nomina11GeneralRow[StringLookup.wk(996474035)], Nomina11GeneralRow[StringLookup.wk(996473951)], Nomina11GeneralRow[StringLookup.wk(996473929)]));
                        // In this group, three slots are not taken from the row. The first is
                        // empty and the fourth holds the escaped TipoDeduccion. The fifth is a
                        // fixed text that differs in each block: lookup 996436881 here, 996420990
                        // for perceptions, and the literals "Horas Extra" and "Incapacidad" in the
                        // other two. That value is what sets the four kinds of statement apart in
                        // that slot.
                        Buffer.Append(string.Format(StringLookup.wk(996481745), string.Empty, Nomina11GeneralRow[StringLookup.wk(996442046)], Nomina11GeneralRow[StringLookup.wk(996473952)], TextoSql(deduccionEntity.TipoDeduccion), StringLookup.wk(996436881), Nomina11GeneralRow[StringLookup.wk(996474321)]));
                        Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474364)], Nomina11GeneralRow[StringLookup.wk(996474340)], Nomina11GeneralRow[StringLookup.wk(996474254)], Nomina11GeneralRow[StringLookup.wk(996441997)], Nomina11GeneralRow[StringLookup.wk(996474300)], Nomina11GeneralRow[StringLookup.wk(996474278)]));
                        Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474201)], Nomina11GeneralRow[StringLookup.wk(996474239)], Nomina11GeneralRow[StringLookup.wk(996474214)], Nomina11GeneralRow[StringLookup.wk(996474130)], Nomina11GeneralRow[StringLookup.wk(996474173)], Nomina11GeneralRow[StringLookup.wk(996474157)]));
                        Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474579)], Nomina11GeneralRow[StringLookup.wk(996474565)], Nomina11GeneralRow[StringLookup.wk(996474601)], Nomina11GeneralRow[StringLookup.wk(996474516)], Nomina11GeneralRow[StringLookup.wk(996474496)], Nomina11GeneralRow[StringLookup.wk(996474541)]));
                        Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996429512)], Nomina11GeneralRow[StringLookup.wk(996474458)], Nomina11GeneralRow[StringLookup.wk(996474439)], Nomina11GeneralRow[StringLookup.wk(996474487)], Nomina11GeneralRow[StringLookup.wk(996474472)], Nomina11GeneralRow[StringLookup.wk(996474386)]));
                        // Concepto and Clave come from the deduction and are escaped, because
                        // entity text did not pass through EscaparTextoFila. The slot for key
                        // 996474876 is left empty.
                        Buffer.Append(string.Format(StringLookup.wk(996481745), TextoSql(deduccionEntity.Concepto), Nomina11GeneralRow[StringLookup.wk(996474418)], Nomina11GeneralRow[StringLookup.wk(996474401)], TextoSql(deduccionEntity.Clave), string.Empty, Nomina11GeneralRow[StringLookup.wk(996474861)]));
                        // The slot for key 996474700 is empty. The last slot is a date reformatted
                        // by FormatearFecha, so a DBNull in that row column throws here.
                        Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474782)], Nomina11GeneralRow[StringLookup.wk(996474767)], Nomina11GeneralRow[StringLookup.wk(996474807)], Nomina11GeneralRow[StringLookup.wk(996474787)], string.Empty, FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474738)])));
                        // This group uses its own template. Its first three slots are dates passed
                        // through FormatearFecha, followed by two zeros and lookup 996580194.
                        Buffer.Append(string.Format(StringLookup.wk(996580167), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474655)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474624)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474662)]), 0, 0, StringLookup.wk(996580194)));
                        // From here to the end, the value groups use the same six-slot template as
                        // the name groups. The first three slots are fixed: lookup 996580107, 0
                        // and 1.
                        Buffer.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996580107), 0, 1, Nomina11GeneralRow[StringLookup.wk(996441858)], Nomina11GeneralRow[StringLookup.wk(996472907)], Nomina11GeneralRow[StringLookup.wk(996472946)]));
                        Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996429560)], Nomina11GeneralRow[StringLookup.wk(996472860)], Nomina11GeneralRow[StringLookup.wk(996472892)], Nomina11GeneralRow[StringLookup.wk(996472864)], Nomina11GeneralRow[StringLookup.wk(996473288)], Nomina11GeneralRow[StringLookup.wk(996473332)]));
                        // Deductions write their own ImporteGravado and ImporteExento into the
                        // first two slots of this group and keep the row's values in the other
                        // four. Perceptions write zeros in those four.
                        Buffer.Append(string.Format(StringLookup.wk(996580299), deduccionEntity.ImporteGravado, deduccionEntity.ImporteExento, Nomina11GeneralRow[StringLookup.wk(996473252)], Nomina11GeneralRow[StringLookup.wk(996473168)], Nomina11GeneralRow[StringLookup.wk(996473207)], Nomina11GeneralRow[StringLookup.wk(996473119)]));
                        // Only the first two slots of this group come from the row. The rest of
                        // the statement, four slots here and then 6, 6 and 3 more, is always zero
                        // in every block.
                        Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996473089)], Nomina11GeneralRow[StringLookup.wk(996473125)], 0, 0, 0, 0));
                        Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                        Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                        Buffer.AppendLine(string.Format(StringLookup.wk(996574010), 0, 0, 0));
                        // GO on its own line ends the batch for this statement in SQL Server
                        // script tools. Each item therefore ends up in a batch of its own.
                        Buffer.AppendLine("GO");
                    }
                }

            // Perceptions come second. The null check and the count check share one condition, so
            // an empty list writes nothing.
            if (Nomina11.PercepcionesEntity != null && Nomina11.PercepcionesEntity.PersepcionEntity.Count > 0)
            {
                foreach (var percepcionEntity in Nomina11.PercepcionesEntity.PersepcionEntity)
                {


                    // As with deductions, null fields are replaced with empty strings on the
                    // caller's objects before the values are escaped and written.
                    if (percepcionEntity.TipoPercepcion == null)
                        percepcionEntity.TipoPercepcion = string.Empty;
                    if (percepcionEntity.Concepto == null)
                        percepcionEntity.Concepto = string.Empty;
                    if (percepcionEntity.Clave == null)
                        percepcionEntity.Clave = string.Empty;

                    // The prefix is the same one used for deductions, so both kinds of statement
                    // list the same names in the same order.
                    Buffer.AppendLine(string.Format(StringLookup.wk(996580332), SubBuilder.ToString(), GLOBAL.gUsuario.Iniciales));
                    Buffer.Append(string.Format(StringLookup.wk(996580268), Nomina11GeneralRow[StringLookup.wk(996471647)], Nomina11GeneralRow[StringLookup.wk(996471627)], Nomina11GeneralRow[StringLookup.wk(996471671)], Nomina11GeneralRow[StringLookup.wk(996471648)], Nomina11GeneralRow[StringLookup.wk(996471563)]));
                    Buffer.Append(string.Format(StringLookup.wk(996580268), string.Empty, string.Empty, Nomina11GeneralRow[StringLookup.wk(996441907)], Nomina11GeneralRow[StringLookup.wk(996474056)], Nomina11GeneralRow[StringLookup.wk(996474097)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow["UUID"], Nomina11GeneralRow[StringLookup.wk(996473990)], Nomina11GeneralRow[StringLookup.wk(996468165)], Nomina11GeneralRow[StringLookup.wk(996474035)], Nomina11GeneralRow[StringLookup.wk(996473951)], Nomina11GeneralRow[StringLookup.wk(996473929)]));
                    // The type slot takes the escaped TipoPercepcion. The fixed text after it
                    // comes from lookup 996420990, not the deduction lookup.
                    Buffer.Append(string.Format(StringLookup.wk(996481745), string.Empty, Nomina11GeneralRow[StringLookup.wk(996442046)], Nomina11GeneralRow[StringLookup.wk(996473952)], TextoSql(percepcionEntity.TipoPercepcion), StringLookup.wk(996420990), Nomina11GeneralRow[StringLookup.wk(996474321)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474364)], Nomina11GeneralRow[StringLookup.wk(996474340)], Nomina11GeneralRow[StringLookup.wk(996474254)], Nomina11GeneralRow[StringLookup.wk(996441997)], Nomina11GeneralRow[StringLookup.wk(996474300)], Nomina11GeneralRow[StringLookup.wk(996474278)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474201)], Nomina11GeneralRow[StringLookup.wk(996474239)], Nomina11GeneralRow[StringLookup.wk(996474214)], Nomina11GeneralRow[StringLookup.wk(996474130)], Nomina11GeneralRow[StringLookup.wk(996474173)], Nomina11GeneralRow[StringLookup.wk(996474157)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474579)], Nomina11GeneralRow[StringLookup.wk(996474565)], Nomina11GeneralRow[StringLookup.wk(996474601)], Nomina11GeneralRow[StringLookup.wk(996474516)], Nomina11GeneralRow[StringLookup.wk(996474496)], Nomina11GeneralRow[StringLookup.wk(996474541)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996429512)], Nomina11GeneralRow[StringLookup.wk(996474458)], Nomina11GeneralRow[StringLookup.wk(996474439)], Nomina11GeneralRow[StringLookup.wk(996474487)], Nomina11GeneralRow[StringLookup.wk(996474472)], Nomina11GeneralRow[StringLookup.wk(996474386)]));
                    // Concepto and Clave come from the perception and are escaped here. The final
                    // row value is written through ToString. For a DBNull this gives the same
                    // empty text that string.Format would give.
                    Buffer.Append(string.Format(StringLookup.wk(996481745), TextoSql(percepcionEntity.Concepto), Nomina11GeneralRow[StringLookup.wk(996474418)], Nomina11GeneralRow[StringLookup.wk(996474401)], TextoSql(percepcionEntity.Clave), string.Empty, Nomina11GeneralRow[StringLookup.wk(996474861)].ToString()));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474782)], Nomina11GeneralRow[StringLookup.wk(996474767)], Nomina11GeneralRow[StringLookup.wk(996474807)], Nomina11GeneralRow[StringLookup.wk(996474787)], string.Empty, FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474738)])));
                    Buffer.Append(string.Format(StringLookup.wk(996580167), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474655)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474624)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474662)]), 0, 0, StringLookup.wk(996580194)));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996580107), 0, 1, Nomina11GeneralRow[StringLookup.wk(996441858)], Nomina11GeneralRow[StringLookup.wk(996472907)], Nomina11GeneralRow[StringLookup.wk(996472946)]));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996429560)], Nomina11GeneralRow[StringLookup.wk(996472860)], Nomina11GeneralRow[StringLookup.wk(996472892)], Nomina11GeneralRow[StringLookup.wk(996472864)], Nomina11GeneralRow[StringLookup.wk(996473288)], Nomina11GeneralRow[StringLookup.wk(996473332)]));
                    // ImporteGravado and ImporteExento come first. The four slots that deductions
                    // take from the row are set to zero here. For example, a perception with 500
                    // taxed and 0 exempt writes 500, 0, 0, 0, 0, 0.
                    Buffer.Append(string.Format(StringLookup.wk(996580299), percepcionEntity.ImporteGravado, percepcionEntity.ImporteExento, 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996473089)], Nomina11GeneralRow[StringLookup.wk(996473125)], 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                    Buffer.AppendLine(string.Format(StringLookup.wk(996574010), 0, 0, 0));
                    Buffer.AppendLine("GO");

                }
            }

            // Overtime entries come third. Each one gives a statement in which most money slots
            // are zero and the hours data sit in their own slots.
            if (Nomina11.HorasExtraEntity != null && Nomina11.HorasExtraEntity.Count > 0)
            {
                foreach (var hextraEntity in Nomina11.HorasExtraEntity)
                {


                    // Only TipoHoras is replaced when null, and the change is written back into
                    // the caller's entity.
                    if (hextraEntity.TipoHoras == null)
                        hextraEntity.TipoHoras = string.Empty;

                    Buffer.AppendLine(string.Format(StringLookup.wk(996580332), SubBuilder.ToString(), GLOBAL.gUsuario.Iniciales));
                    Buffer.Append(string.Format(StringLookup.wk(996580268), Nomina11GeneralRow[StringLookup.wk(996471647)], Nomina11GeneralRow[StringLookup.wk(996471627)], Nomina11GeneralRow[StringLookup.wk(996471671)], Nomina11GeneralRow[StringLookup.wk(996471648)], Nomina11GeneralRow[StringLookup.wk(996471563)]));
                    Buffer.Append(string.Format(StringLookup.wk(996580268), string.Empty, string.Empty, Nomina11GeneralRow[StringLookup.wk(996441907)], Nomina11GeneralRow[StringLookup.wk(996474056)], Nomina11GeneralRow[StringLookup.wk(996474097)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow["UUID"], Nomina11GeneralRow[StringLookup.wk(996473990)], Nomina11GeneralRow[StringLookup.wk(996468165)], Nomina11GeneralRow[StringLookup.wk(996474035)], Nomina11GeneralRow[StringLookup.wk(996473951)], Nomina11GeneralRow[StringLookup.wk(996473929)]));
                    // Overtime has no type code in this slot, so it is left empty. The fixed text
                    // slot holds the literal "Horas Extra".
                    Buffer.Append(string.Format(StringLookup.wk(996481745), string.Empty, Nomina11GeneralRow[StringLookup.wk(996442046)], Nomina11GeneralRow[StringLookup.wk(996473952)], string.Empty, "Horas Extra", Nomina11GeneralRow[StringLookup.wk(996474321)]));
                    // In the first slot of this group, TipoHoras replaces the row's value for key
                    // 996474364. The other five slots keep the row's values.
                    Buffer.Append(string.Format(StringLookup.wk(996481745), TextoSql(hextraEntity.TipoHoras), Nomina11GeneralRow[StringLookup.wk(996474340)], Nomina11GeneralRow[StringLookup.wk(996474254)], Nomina11GeneralRow[StringLookup.wk(996441997)], Nomina11GeneralRow[StringLookup.wk(996474300)], Nomina11GeneralRow[StringLookup.wk(996474278)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474201)], Nomina11GeneralRow[StringLookup.wk(996474239)], Nomina11GeneralRow[StringLookup.wk(996474214)], Nomina11GeneralRow[StringLookup.wk(996474130)], Nomina11GeneralRow[StringLookup.wk(996474173)], Nomina11GeneralRow[StringLookup.wk(996474157)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474579)], Nomina11GeneralRow[StringLookup.wk(996474565)], Nomina11GeneralRow[StringLookup.wk(996474601)], Nomina11GeneralRow[StringLookup.wk(996474516)], Nomina11GeneralRow[StringLookup.wk(996474496)], Nomina11GeneralRow[StringLookup.wk(996474541)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996429512)], Nomina11GeneralRow[StringLookup.wk(996474458)], Nomina11GeneralRow[StringLookup.wk(996474439)], Nomina11GeneralRow[StringLookup.wk(996474487)], Nomina11GeneralRow[StringLookup.wk(996474472)], Nomina11GeneralRow[StringLookup.wk(996474386)]));
                    // Overtime has no Concepto or Clave. Those slots, and the one after them, are
                    // left empty.
                    Buffer.Append(string.Format(StringLookup.wk(996481745), string.Empty, Nomina11GeneralRow[StringLookup.wk(996474418)], Nomina11GeneralRow[StringLookup.wk(996474401)], string.Empty, string.Empty, Nomina11GeneralRow[StringLookup.wk(996474861)].ToString()));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474782)], Nomina11GeneralRow[StringLookup.wk(996474767)], Nomina11GeneralRow[StringLookup.wk(996474807)], Nomina11GeneralRow[StringLookup.wk(996474787)], string.Empty, FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474738)])));
                    Buffer.Append(string.Format(StringLookup.wk(996580167), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474655)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474624)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474662)]), 0, 0, StringLookup.wk(996580194)));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996580107), 0, 1, Nomina11GeneralRow[StringLookup.wk(996441858)], Nomina11GeneralRow[StringLookup.wk(996472907)], Nomina11GeneralRow[StringLookup.wk(996472946)]));
                    // ImportePagado fills the last slot of this group, where the other blocks
                    // write the row's value for key 996473332.
                    Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996429560)], Nomina11GeneralRow[StringLookup.wk(996472860)], Nomina11GeneralRow[StringLookup.wk(996472892)], Nomina11GeneralRow[StringLookup.wk(996472864)], Nomina11GeneralRow[StringLookup.wk(996473288)], hextraEntity.ImportePagado));
                    // HorasExtra goes in the third slot and Dias in the fifth. All other slots are
                    // zero, so no taxed or exempt amounts are written for overtime.
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, hextraEntity.HorasExtra, 0, hextraEntity.Dias, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996473089)], Nomina11GeneralRow[StringLookup.wk(996473125)], 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                    Buffer.AppendLine(string.Format(StringLookup.wk(996574010), 0, 0, 0));
                    Buffer.AppendLine("GO");

                }
            }

            // Incapacities come last. None of their fields are replaced when null. A null
            // TipoIncapacidad passes through TextoSql unchanged, and string.Format writes it as
            // empty text.
            if(Nomina11.IncapacidadEntity != null && Nomina11.IncapacidadEntity.Count > 0)
            {
                foreach (var incapEntity in Nomina11.IncapacidadEntity)
                {

                    Buffer.AppendLine(string.Format(StringLookup.wk(996580332), SubBuilder.ToString(), GLOBAL.gUsuario.Iniciales));
                    Buffer.Append(string.Format(StringLookup.wk(996580268), Nomina11GeneralRow[StringLookup.wk(996471647)], Nomina11GeneralRow[StringLookup.wk(996471627)], Nomina11GeneralRow[StringLookup.wk(996471671)], Nomina11GeneralRow[StringLookup.wk(996471648)], Nomina11GeneralRow[StringLookup.wk(996471563)]));
                    Buffer.Append(string.Format(StringLookup.wk(996580268), string.Empty, string.Empty, Nomina11GeneralRow[StringLookup.wk(996441907)], Nomina11GeneralRow[StringLookup.wk(996474056)], Nomina11GeneralRow[StringLookup.wk(996474097)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow["UUID"], Nomina11GeneralRow[StringLookup.wk(996473990)], Nomina11GeneralRow[StringLookup.wk(996468165)], Nomina11GeneralRow[StringLookup.wk(996474035)], Nomina11GeneralRow[StringLookup.wk(996473951)], Nomina11GeneralRow[StringLookup.wk(996473929)]));
                    // The fixed text slot holds the literal "Incapacidad", and the type slot
                    // before it is left empty.
                    Buffer.Append(string.Format(StringLookup.wk(996481745), string.Empty, Nomina11GeneralRow[StringLookup.wk(996442046)], Nomina11GeneralRow[StringLookup.wk(996473952)], string.Empty, "Incapacidad", Nomina11GeneralRow[StringLookup.wk(996474321)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474364)], Nomina11GeneralRow[StringLookup.wk(996474340)], Nomina11GeneralRow[StringLookup.wk(996474254)], Nomina11GeneralRow[StringLookup.wk(996441997)], Nomina11GeneralRow[StringLookup.wk(996474300)], Nomina11GeneralRow[StringLookup.wk(996474278)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474201)], Nomina11GeneralRow[StringLookup.wk(996474239)], Nomina11GeneralRow[StringLookup.wk(996474214)], Nomina11GeneralRow[StringLookup.wk(996474130)], Nomina11GeneralRow[StringLookup.wk(996474173)], Nomina11GeneralRow[StringLookup.wk(996474157)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474579)], Nomina11GeneralRow[StringLookup.wk(996474565)], Nomina11GeneralRow[StringLookup.wk(996474601)], Nomina11GeneralRow[StringLookup.wk(996474516)], Nomina11GeneralRow[StringLookup.wk(996474496)], Nomina11GeneralRow[StringLookup.wk(996474541)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996429512)], Nomina11GeneralRow[StringLookup.wk(996474458)], Nomina11GeneralRow[StringLookup.wk(996474439)], Nomina11GeneralRow[StringLookup.wk(996474487)], Nomina11GeneralRow[StringLookup.wk(996474472)], Nomina11GeneralRow[StringLookup.wk(996474386)]));
                    Buffer.Append(string.Format(StringLookup.wk(996481745), string.Empty, Nomina11GeneralRow[StringLookup.wk(996474418)], Nomina11GeneralRow[StringLookup.wk(996474401)], string.Empty, string.Empty, Nomina11GeneralRow[StringLookup.wk(996474861)].ToString()));
                    // In this block the slot for key 996474700 gets 0, while the other three
                    // blocks write an empty string there.
                    Buffer.Append(string.Format(StringLookup.wk(996481745), Nomina11GeneralRow[StringLookup.wk(996474782)], Nomina11GeneralRow[StringLookup.wk(996474767)], Nomina11GeneralRow[StringLookup.wk(996474807)], Nomina11GeneralRow[StringLookup.wk(996474787)], 0, FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474738)])));
                    Buffer.Append(string.Format(StringLookup.wk(996580167), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474655)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474624)]), FormatearFecha(Nomina11GeneralRow[StringLookup.wk(996474662)]), 0, 0, StringLookup.wk(996580194)));
                    // The escaped TipoIncapacidad replaces the row's value for key 996472907. The
                    // other slots in this group match the other blocks.
                    Buffer.Append(string.Format(StringLookup.wk(996580299), StringLookup.wk(996580107), 0, 1, Nomina11GeneralRow[StringLookup.wk(996441858)], TextoSql(incapEntity.TipoIncapacidad), Nomina11GeneralRow[StringLookup.wk(996472946)]));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996429560)], Nomina11GeneralRow[StringLookup.wk(996472860)], Nomina11GeneralRow[StringLookup.wk(996472892)], Nomina11GeneralRow[StringLookup.wk(996472864)], Nomina11GeneralRow[StringLookup.wk(996473288)], Nomina11GeneralRow[StringLookup.wk(996473332)]));
                    // DiasIncapacidad and Descuento fill the fourth and sixth slots. The third and
                    // fifth slots keep the row's values, and the first two are zero.
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, Nomina11GeneralRow[StringLookup.wk(996473252)], incapEntity.DiasIncapacidad, Nomina11GeneralRow[StringLookup.wk(996473207)], incapEntity.Descuento));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), Nomina11GeneralRow[StringLookup.wk(996473089)], Nomina11GeneralRow[StringLookup.wk(996473125)], 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                    Buffer.Append(string.Format(StringLookup.wk(996580299), 0, 0, 0, 0, 0, 0));
                    Buffer.AppendLine(string.Format(StringLookup.wk(996574010), 0, 0, 0));
                    Buffer.AppendLine("GO");

                }
            }

            // After all per-item statements, CLS_MAESTRA is used to find the eBook header table
            // and its book id. It receives this DAL's ConnectionString before any lookup, because
            // the lookups depend on it.
            CLS_MAESTRA dalEBook = new CLS_MAESTRA();
            dalEBook.ConnectionString = this.ConnectionString;
            dalEBook.GetHeaderTableName(StringLookup.wk(996425505));
            // The header table name returned for lookup key 996428319 is also the key used to
            // fetch the book id on the next line.
            string eBook11Headername = dalEBook.GetHeaderTableName(StringLookup.wk(996428319));
            int eBook11id = dalEBook.GetBookIdbyTableName(eBook11Headername);

            // The final statement ties the receipt table to the eBook header table and book id,
            // keyed by the escaped ClaveNomina and uuid from MaestraInfo. It is written even when
            // all four item lists are empty. In that case the script holds only the two opening
            // lines and this one.
            Buffer.AppendLine(string.Format(StringLookup.wk(996593521), gReciboSATTablename, eBook11Headername,
                                                             eBook11id, TextoSql(MaestraInfo.ClaveNomina),
                                                             TextoSql(MaestraInfo.uuid)));

            // The script is only returned. Nothing in this method runs the statements it has
            // written.
            return Buffer.ToString();

        }

        /// <summary>
        /// Convierte el valor a fecha y le da el formato de fecha del recibo
        /// </summary>
        /// <param name="valor">Valor de la fecha</param>
        /// <returns>Fecha con formato</returns>
        private static string FormatearFecha(object valor)
        {
            // Convert.ToDateTime turns null into DateTime.MinValue, throws InvalidCastException
            // for DBNull, and parses strings with the current culture. The output pattern comes
            // from lookup 996439066.
            return Convert.ToDateTime(valor).ToString(StringLookup.wk(996439066));
        }

        /// <summary>
        /// Duplica las comillas simples de un valor de texto para usarlo dentro de una literal del script
        /// </summary>
        /// <param name="valor">Valor a escribir en el script</param>
        /// <returns>Valor con las comillas duplicadas si es texto, o el mismo valor</returns>
        private static object TextoSql(object valor)
        {
            // Only string values are changed. Numbers, dates, null and DBNull are returned as they
            // are, so the caller can pass any row or entity value.
            string texto = valor as string;
            // Each single quote is doubled so the text can sit inside a quoted literal. For
            // example, Pago 'extra' becomes Pago ''extra''.
            return texto != null ? texto.Replace("'", "''") : valor;
        }

        /// <summary>
        /// Duplica las comillas simples de las columnas de texto de la fila
        /// </summary>
        /// <param name="fila">Fila con los datos del recibo</param>
        private static void EscaparTextoFila(DataRow fila)
        {
            // The loop changes settings on the columns of the whole table, not just this row.
            // Those settings remain on the table after this method returns.
            foreach (DataColumn columna in fila.Table.Columns)
            {
                // Only text columns holding a value are touched. DBNull cells, numbers and dates
                // are left for string.Format and FormatearFecha to handle.
                if (columna.DataType == typeof(string) && !fila.IsNull(columna))
                {
                    // The column is made writable first, because assigning to a read-only column
                    // throws ReadOnlyException.
                    columna.ReadOnly = false;
                    // MaxLength is set to -1, meaning no limit, because doubling quotes lengthens
                    // the text. For example, a 10-character value with two quotes becomes 12
                    // characters and would be rejected by a column limited to 10.
                    columna.MaxLength = -1;
                    // The value is replaced in place, so every later read of this row in
                    // BuildNomina11String gets the escaped text.
                    fila[columna] = ((string)fila[columna]).Replace("'", "''");
                }
            }
        }


        #endregion

        #endregion Agregar apartir de ALW

      
    }
}
