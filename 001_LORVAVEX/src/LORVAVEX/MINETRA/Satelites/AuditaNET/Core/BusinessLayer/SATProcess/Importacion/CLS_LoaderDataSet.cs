/*
 * Turns a parsed CFDI comprobante into rows of an in-memory DataSet for import. AddComprobanteRow
 * writes one header row into proc_mta_cfd_join, using the Comprobante object and the dates and
 * remarks already parsed into a second DataSet, and returns that row's sequential id.
 * AddComplementRows walks the comprobante's complement XML. For each pago10:Pagos element it
 * writes one mta_cfd row, then one proc_mta_cfdrel row per pago10:DoctoRelacionado, and one
 * proc_mta_cfdrelimp row per pago10:ImpuestosDR beneath that. Each level stores its parent's id in
 * intidImportacionArc, forming a chain from payment to tax detail, and every id depends on how
 * many rows the shared dataSet tables already hold.
 */
using CFDlibSerializer.Entities.Cfd32;
using System;
using System.Data;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// IDJoin is written to intidImportacionArc of each payment row, tying it to a header row.
        /// A comprobante whose complement holds no elements adds nothing. If Complemento itself is
        /// null, reading Any throws, and the error surfaces through the catch at the end.
        /// </summary>
        private void AddComplementRows(Comprobante e, int IDJoin)
        {
            try
            {
                // Any may be null or empty when the complement carries no XML nodes, and both
                // cases skip all processing.
                if (e.Complemento.Any != null && e.Complemento.Any.Count() > 0)
                {
                    foreach (XmlElement XmlElement in e.Complemento.Any)
                    {
                        // The name comparison is exact and case-sensitive and includes the prefix,
                        // so only elements literally named pago10:Pagos produce rows.
                        if (XmlElement.Name.Equals("pago10:Pagos"))
                        {
                            String sL;
                            // The id is one past the rows currently in mta_cfd: with 3 rows
                            // already there, this row gets 4. NewRow does not add the row, so the
                            // count stays the same until Rows.Add below.
                            int iColsId = dataSet.Tables["mta_cfd"].Rows.Count + 1;

                            DataRow dRow = dataSet.Tables["mta_cfd"].NewRow();
                            // Audit columns start with empty review fields, the importing user's
                            // login, the current time, zero cancel and block flags, and lngedo 1.
                            // The same block repeats for every table written in this file.
                            dRow["fchcrc"] = System.DBNull.Value;
                            dRow["lngprm"] = iColsId;
                            dRow["datfch"] = DateTime.Now;
                            dRow["datfchcrc"] = System.DBNull.Value;
                            dRow["strusr"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                            dRow["strusrcrc"] = System.DBNull.Value;
                            dRow["strmtvcnl"] = System.DBNull.Value;
                            dRow["lngcndcnl"] = 0;
                            dRow["lngcndblo"] = 0;
                            dRow["lngedo"] = 1;
                            dRow["intidImportacionArc"] = IDJoin;

                            // Attribute names are lowercased before matching, so attribute case is
                            // ignored, while element names elsewhere still match case-sensitively.
                            // Attributes not listed fall to default and are dropped.
                            foreach (XmlAttribute oComprobanteAttribute in XmlElement.Attributes)
                            {
                                sL = oComprobanteAttribute.Name.ToLower();
                                switch (sL)
                                {
                                    // Only some totals go through Convert.ToDecimal. It throws on
                                    // non-numeric text, which ends the whole method through the
                                    // catch, leaving any rows already added by earlier Pagos
                                    // elements in the tables.
                                    case "totaltrasladosbaseiva16": dRow["dbltttranivabse16"] = Convert.ToDecimal(oComprobanteAttribute.Value); break;
                                    case "totaltrasladosiva16": dRow["dbltttraniva16"] = oComprobanteAttribute.Value; break;
                                    case "totaltrasladosbaseiva0": dRow["dbltttranivabse0"] = oComprobanteAttribute.Value; break;
                                    case "totaltrasladosbaseiva": dRow["dbltttranivabse"] = oComprobanteAttribute.Value; break;
                                    case "totaltrasladosiva0": dRow["dbltttraniva0"] = oComprobanteAttribute.Value; break;
                                    case "totaltrasladosiva": dRow["dbltttraniva"] = oComprobanteAttribute.Value; break;
                                    case "totaltrasladosbaseieps": dRow["dbltttraniepsbse"] = Convert.ToDecimal(oComprobanteAttribute.Value); break;
                                    case "totaltrasladosbasen": dRow["dbltttranbse"] = Convert.ToDecimal(oComprobanteAttribute.Value); break;
                                    case "totaltrasladosn": dRow["dbltttran"] = oComprobanteAttribute.Value; break;
                                    case "totaltrasladosbaseisr": dRow["dbltttranisrbse"] = Convert.ToDecimal(oComprobanteAttribute.Value); break;
                                    case "version": dRow["strprm"] = oComprobanteAttribute.Value; break;
                                    case "uuid": dRow["struuid"] = oComprobanteAttribute.Value; break;
                                    default: break;
                                }
                            }

                            // GetElementsByTagName searches all descendants, not just direct
                            // children. When several pago10:Totales elements exist, each pass
                            // writes the same columns, so the values of the last one in document
                            // order remain.
                            foreach (XmlNode oChildNode in XmlElement.GetElementsByTagName("pago10:Totales"))
                            {
                                foreach (XmlAttribute oAttribute in oChildNode.Attributes)
                                {
                                    sL = oAttribute.Name.ToLower();
                                    switch (sL)
                                    {
                                        case "montototalpagos": dRow["dblmnttotpgo"] = oAttribute.Value; break;
                                        default: break;
                                    }
                                }

                                // ChildNodes holds only direct children, so a TrasladosP must sit
                                // immediately under Totales to be read. Several of them overwrite
                                // the same strtot columns, and the last one wins.
                                foreach (XmlNode oComprobanteNode in oChildNode.ChildNodes)
                                {
                                    if (oComprobanteNode.Name == "pago10:TrasladosP")
                                    {
                                        foreach (XmlAttribute oAttribute in oComprobanteNode.Attributes)
                                        {
                                            sL = oAttribute.Name.ToLower();
                                            switch (sL)
                                            {
                                                case "basep": dRow["strtotbse"] = oAttribute.Value; break;
                                                case "impuestop": dRow["strtotimp"] = oAttribute.Value; break;
                                                case "tasaoexentop": dRow["strtottas"] = oAttribute.Value; break;
                                                case "tipofactorp": dRow["strtottipfac"] = oAttribute.Value; break;
                                                case "importep": dRow["strtotimpo"] = oAttribute.Value; break;
                                                case "serie": dRow["strtotsre"] = oAttribute.Value; break;
                                                case "folio": dRow["strtotflo"] = oAttribute.Value; break;
                                                case "baser": dRow["strtotbser"] = oAttribute.Value; break;
                                                case "impuestor": dRow["strtotimpr"] = oAttribute.Value; break;
                                                case "importer": dRow["strtotimpor"] = oAttribute.Value; break;
                                                default: break;
                                            }
                                        }
                                    }
                                }
                            }

                            // From each pago10:Pago only the document id and operation number are
                            // kept. With several payments in one complement, the single row ends
                            // up holding the last payment's values.
                            foreach (XmlNode oNode in XmlElement.GetElementsByTagName("pago10:Pago"))
                            {
                                foreach (XmlAttribute oAttribute in oNode.Attributes)
                                {
                                    sL = oAttribute.Name.ToLower();
                                    if (sL == "iddocumento") { dRow["strpgoiddoc"] = oAttribute.Value; }
                                    else if (sL == "numoperacion") { dRow["strpgonumope"] = oAttribute.Value; }
                                }
                            }

                            // Same pattern as Totales, but filling the strimp columns. ImpuestosP
                            // elements are found at any depth, and their direct TrasladosP
                            // children overwrite each other in turn.
                            foreach (XmlNode oChildNode in XmlElement.GetElementsByTagName("pago10:ImpuestosP"))
                            {
                                foreach (XmlAttribute oAttribute in oChildNode.Attributes)
                                {
                                    sL = oAttribute.Name.ToLower();
                                    switch (sL)
                                    {
                                        case "montototalpagos": dRow["strimpmnttot"] = oAttribute.Value; break;
                                        case "iddocumento": dRow["strimpiddoc"] = oAttribute.Value; break;
                                        default: break;
                                    }
                                }

                                foreach (XmlNode oComprobanteNode in oChildNode.ChildNodes)
                                {
                                    if (oComprobanteNode.Name == "pago10:TrasladosP")
                                    {
                                        foreach (XmlAttribute oAttribute in oComprobanteNode.Attributes)
                                        {
                                            sL = oAttribute.Name.ToLower();
                                            switch (sL)
                                            {
                                                case "basep": dRow["strimpbse"] = oAttribute.Value; break;
                                                case "impuestop": dRow["strimpimp"] = oAttribute.Value; break;
                                                case "tasaoexentop": dRow["strimptas"] = oAttribute.Value; break;
                                                case "tipofactorp": dRow["strimptipfac"] = oAttribute.Value; break;
                                                case "importep": dRow["strimpimpo"] = oAttribute.Value; break;
                                                case "serie": dRow["strimpsre"] = oAttribute.Value; break;
                                                case "folio": dRow["strimpflo"] = oAttribute.Value; break;
                                                case "baser": dRow["strimpbser"] = oAttribute.Value; break;
                                                case "impuestor": dRow["strimpimpr"] = oAttribute.Value; break;
                                                case "importer": dRow["strimpimpor"] = oAttribute.Value; break;
                                                default: break;
                                            }
                                        }
                                    }
                                }
                            }

                            // Withholdings follow the same pattern into the strret columns, except
                            // that the detail children are named pago10:RetencionP rather than a
                            // TrasladosP form.
                            foreach (XmlNode oChildNode in XmlElement.GetElementsByTagName("pago10:RetencionesP"))
                            {
                                foreach (XmlAttribute oAttribute in oChildNode.Attributes)
                                {
                                    sL = oAttribute.Name.ToLower();
                                    switch (sL)
                                    {
                                        case "montototalpagos": dRow["strretmnttot"] = oAttribute.Value; break;
                                        case "iddocumento": dRow["strretiddoc"] = oAttribute.Value; break;
                                        case "rfcemisorctaord": dRow["strretrfcord"] = oAttribute.Value; break;
                                        case "nombancoordext": dRow["strretbcoord"] = oAttribute.Value; break;
                                        default: break;
                                    }
                                }

                                foreach (XmlNode oComprobanteNode in oChildNode.ChildNodes)
                                {
                                    if (oComprobanteNode.Name == "pago10:RetencionP")
                                    {
                                        foreach (XmlAttribute oAttribute in oComprobanteNode.Attributes)
                                        {
                                            sL = oAttribute.Name.ToLower();
                                            switch (sL)
                                            {
                                                case "basep": dRow["strretbse"] = oAttribute.Value; break;
                                                case "impuestop": dRow["strretimp"] = oAttribute.Value; break;
                                                case "tasaoexentop": dRow["strrettas"] = oAttribute.Value; break;
                                                case "tipofactorp": dRow["strrettipfac"] = oAttribute.Value; break;
                                                case "importep": dRow["strretimpo"] = oAttribute.Value; break;
                                                case "serie": dRow["strretsre"] = oAttribute.Value; break;
                                                case "folio": dRow["strretflo"] = oAttribute.Value; break;
                                                case "baser": dRow["strretbser"] = oAttribute.Value; break;
                                                case "impuestor": dRow["strretimpr"] = oAttribute.Value; break;
                                                case "importer": dRow["strretimpor"] = oAttribute.Value; break;
                                                default: break;
                                            }
                                        }
                                    }
                                }
                            }

                            // The payment row joins mta_cfd here, after every attribute pass and
                            // before the related documents, whose rows point back to iColsId.
                            dRow.Table.Rows.Add(dRow);

                            // Each related document gets its own proc_mta_cfdrel row. Its
                            // intidImportacionArc is iColsId, the payment row above, not IDJoin,
                            // so the link runs payment to document.
                            foreach (XmlNode oChildNode in XmlElement.GetElementsByTagName("pago10:DoctoRelacionado"))
                            {
                                // Same count-based id: with an empty proc_mta_cfdrel table, the
                                // first related document gets 1 and the next gets 2, because each
                                // one is added before the loop repeats.
                                int iColsIdH = dataSet.Tables["proc_mta_cfdrel"].Rows.Count + 1;
                                DataRow dRowH = dataSet.Tables["proc_mta_cfdrel"].NewRow();
                                dRowH["fchcrc"] = System.DBNull.Value;
                                dRowH["lngprm"] = iColsIdH;
                                dRowH["datfch"] = DateTime.Now;
                                dRowH["datfchcrc"] = System.DBNull.Value;
                                dRowH["strusr"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                                dRowH["strusrcrc"] = System.DBNull.Value;
                                dRowH["strmtvcnl"] = System.DBNull.Value;
                                dRowH["lngcndcnl"] = 0;
                                dRowH["lngcndblo"] = 0;
                                dRowH["lngedo"] = 1;
                                dRowH["intidImportacionArc"] = iColsId;

                                foreach (XmlAttribute oAttribute in oChildNode.Attributes)
                                {
                                    sL = oAttribute.Name.ToLower();
                                    switch (sL)
                                    {
                                        case "serie": dRowH["strsrerel"] = oAttribute.Value; break;
                                        case "folio": dRowH["strflorel"] = oAttribute.Value; break;
                                        // Amount, installment number and paid amount go through
                                        // Convert.ToDecimal, so a non-numeric value here also
                                        // aborts the method. Series, folio and currency are stored
                                        // as text.
                                        case "montodocumento": dRowH["dblmntdoc"] = Convert.ToDecimal(oAttribute.Value); break;
                                        case "monedadr": dRowH["strmdarel"] = oAttribute.Value; break;
                                        case "numparcialidad": dRowH["dblnumpar"] = Convert.ToDecimal(oAttribute.Value); break;
                                        case "imppagado": dRowH["dblimppag"] = Convert.ToDecimal(oAttribute.Value); break;
                                        default: break;
                                    }
                                }

                                // Only direct children named pago10:ImpuestosDR are read. Each one
                                // yields a separate proc_mta_cfdrelimp row rather than overwriting
                                // a previous one.
                                foreach (XmlNode oComprobanteNode in oChildNode.ChildNodes)
                                {
                                    if (oComprobanteNode.Name == "pago10:ImpuestosDR")
                                    {
                                        DataRow dRowI = dataSet.Tables["proc_mta_cfdrelimp"].NewRow();
                                        // The count is read after NewRow, which does not add the
                                        // row to Rows, so the id is still one past the rows
                                        // already added.
                                        int iColsIdI = dataSet.Tables["proc_mta_cfdrelimp"].Rows.Count + 1;
                                        dRowI["fchcrc"] = System.DBNull.Value;
                                        dRowI["lngprm"] = iColsIdI;
                                        dRowI["datfch"] = DateTime.Now;
                                        dRowI["datfchcrc"] = System.DBNull.Value;
                                        dRowI["strusr"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                                        dRowI["strusrcrc"] = System.DBNull.Value;
                                        dRowI["strmtvcnl"] = System.DBNull.Value;
                                        dRowI["lngcndcnl"] = 0;
                                        dRowI["lngcndblo"] = 0;
                                        dRowI["lngedo"] = 1;
                                        // The tax row points at iColsIdH, the id of the
                                        // related-document row being built around it.
                                        dRowI["intidImportacionArc"] = iColsIdH;

                                        foreach (XmlAttribute oAttribute in oComprobanteNode.Attributes)
                                        {
                                            sL = oAttribute.Name.ToLower();
                                            switch (sL)
                                            {
                                                case "impuestodr": dRowI["strimpdr"] = oAttribute.Value; break;
                                                case "tipofactordr": dRowI["strtipfacdr"] = oAttribute.Value; break;
                                                case "tasaocuotadr": dRowI["strtasdr"] = oAttribute.Value; break;
                                                case "importedr": dRowI["strimpodr"] = oAttribute.Value; break;
                                                default: break;
                                            }
                                        }
                                        // Tax rows are added before their owning related-document
                                        // row. The ids of the two tables are counted separately,
                                        // so this order does not change either id.
                                        dRowI.Table.Rows.Add(dRowI);
                                    }
                                }
                                dRowH.Table.Rows.Add(dRowH);
                            }

                        }
                    }
                }
            }
            catch (Exception oEx)
            {
                // Any failure reaches the caller as a plain Exception carrying only the original
                // message, for example the format error from a bad decimal.
                throw new Exception(oEx.Message);
            }
        }

        /// <summary>
        /// Builds and adds one proc_mta_cfd_join row and returns its lngprm. The dates and remarks
        /// are read from row 0 of oDataSetXml's proc_mta_cfd and proc_mta_tfd tables, so both
        /// tables need at least one row or the index fails and is rethrown.
        /// </summary>
        private int AddComprobanteRow(Comprobante e, DataSet oDataSetXml, String sVersion)
        {
            int iColsId;

            try
            {
                // The id is one past the current row count, as in the complement tables: 5
                // existing rows give 6.
                iColsId = dataSet.Tables["proc_mta_cfd_join"].Rows.Count + 1;
                DataRow dRow = dataSet.Tables["proc_mta_cfd_join"].NewRow();
                dRow["fchcrc"] = System.DBNull.Value;
                dRow["lngprm"] = iColsId;
                dRow["datfch"] = DateTime.Now;
                dRow["datfchcrc"] = System.DBNull.Value;
                dRow["strusr"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                dRow["strusrcrc"] = System.DBNull.Value;
                dRow["strmtvcnl"] = System.DBNull.Value;
                dRow["lngcndcnl"] = 0;
                dRow["lngcndblo"] = 0;
                dRow["lngedo"] = 1;

                dRow["strbse"] = e.serie;
                dRow["strprm"] = e.version;
                // The voucher type enum is stored as lowercase text. That stored text is later
                // read back as the second argument of GetGroupingId.
                dRow["strtipdoc"] = e.tipoDeComprobante.ToString().ToLower();
                dRow["strimglog"] = e.folio;
                // The raw XML kept by the class in XmlContent is stored with the row.
                dRow["strxml"] = this.XmlContent;

                // Dates carrying an offset or Z parse with a non-Unspecified Kind and are stored
                // as UTC: "2021-03-05T10:00:00-06:00" becomes 16:00 UTC. A value without an offset
                // stays Unspecified and is stored as written.
                DateTime oDateTimeFch = DateTime.Parse(oDataSetXml.Tables["proc_mta_cfd"].Rows[0]["datfchemi"].ToString());
                if (oDateTimeFch.Kind != DateTimeKind.Unspecified)
                    dRow["datfchemi"] = DateTimeOffset.Parse(oDataSetXml.Tables["proc_mta_cfd"].Rows[0]["datfchemi"].ToString()).UtcDateTime;
                else
                    dRow["datfchemi"] = DateTime.Parse(oDataSetXml.Tables["proc_mta_cfd"].Rows[0]["datfchemi"].ToString());

                // The stamping date from proc_mta_tfd gets the same treatment, so both dates are
                // either UTC or kept exactly as in the source.
                oDateTimeFch = DateTime.Parse(oDataSetXml.Tables["proc_mta_tfd"].Rows[0]["fechatimbrado"].ToString());
                if (oDateTimeFch.Kind != DateTimeKind.Unspecified)
                    dRow["datfchtmb"] = DateTimeOffset.Parse(oDataSetXml.Tables["proc_mta_tfd"].Rows[0]["fechatimbrado"].ToString()).UtcDateTime;
                else
                    dRow["datfchtmb"] = DateTime.Parse(oDataSetXml.Tables["proc_mta_tfd"].Rows[0]["fechatimbrado"].ToString());

                dRow["strrfcorg"] = e.Emisor.rfc;
                dRow["strrfcdst"] = e.Receptor.rfc;

                // Subtotal and total are converted to double before storing.
                dRow["dblsbttl"] = Convert.ToDouble(e.subTotal);
                dRow["dbltotlmnda"] = Convert.ToDouble(e.total);
                dRow["lngvldtdno"] = Convert.ToDouble(e.descuento);
                // Remarks come from the already-parsed DataSet rather than from e.
                dRow["strrmr"] = oDataSetXml.Tables["proc_mta_cfd"].Rows[0]["strrmr"].ToString();

                // Only transferred taxes whose impuesto prints as "IVA" are summed. Traslados of
                // IVA 16.00 and 4.00 plus an IEPS of 3.00 give 20.00, and no traslados leave 0.
                double dTotivaTra = 0;

                if (e.Impuestos.Traslados.Count > 0)
                {
                    foreach (ComprobanteImpuestosTraslado oComprobanteInpuestoTraslado in e.Impuestos.Traslados)
                    {
                        ComprobanteImpuestosTrasladoImpuesto oComprobanteImpuestoTrasladoImpuestoItem = oComprobanteInpuestoTraslado.impuesto;
                        // The enum is compared through ToString, so the match depends on the enum
                        // member name being exactly IVA.
                        if (oComprobanteImpuestoTrasladoImpuestoItem.ToString() == "IVA")
                        {
                            dTotivaTra += Convert.ToDouble(oComprobanteInpuestoTraslado.importe);
                        }
                    }
                }

                dRow["dbltotivatra"] = dTotivaTra;

                // TipoFecha "Emision" or an empty string selects the emission date. Any other
                // value selects the stamping date. Both dates were stored just above, so they are
                // read back from the row.
                DateTime oFchXml = this.LoaderSettings.TipoFecha.Equals("Emision") ? Convert.ToDateTime(dRow["datfchemi"]) : string.IsNullOrEmpty(this.LoaderSettings.TipoFecha) ? Convert.ToDateTime(dRow["datfchemi"]) : Convert.ToDateTime(dRow["datfchtmb"]);
                dRow["strlugexp"] = e.Emisor.nombre;
                dRow["strmtdpgo"] = e.Receptor.nombre;
                // Year and month of the chosen date drive strprcvnc and strarccrg. The month text
                // is whatever GetSpanishMonthName returns for that date.
                dRow["strprcvnc"] = oFchXml.Year;
                dRow["strarccrg"] = this.GetSpanishMonthName(oFchXml);
                // Missing currency, payment form, payment method and place of issue are stored as
                // empty strings instead of null.
                dRow["strmdapgo"] = (!String.IsNullOrEmpty(e.Moneda) ? e.Moneda : String.Empty);
                // The exchange rate is stored only when its text parses as a double. Otherwise
                // dbltipcmb keeps the column's default value.
                if ((e.TipoCambio != null) && (!String.IsNullOrEmpty(e.TipoCambio.ToString())))
                {
                    Double oDoubleItem;
                    if (Double.TryParse(e.TipoCambio.ToString(), out oDoubleItem))
                    {
                        dRow["dbltipcmb"] = Convert.ToDouble(e.TipoCambio);
                    }
                }
                dRow["strtipoOperacion"] = (!String.IsNullOrEmpty(e.formaDePago) ? e.formaDePago : String.Empty);
                dRow["strmetpgo"] = (!String.IsNullOrEmpty(e.metodoDePago) ? e.metodoDePago : String.Empty);
                dRow["strrefemi"] = (!String.IsNullOrEmpty(e.LugarExpedicion) ? e.LugarExpedicion : String.Empty);
                // ClassifyRelation sees both the object model and the parsed DataSet, and its
                // result is stored in strdscITC.
                dRow["strdscITC"] = this.ClassifyRelation(e, oDataSetXml);

                // Both values are read back from the row, so strdscITC and strtipdoc must be
                // assigned before this point for GetGroupingId to receive them.
                String sSerie = dRow["strdscITC"].ToString();
                String sVersion_PagosBySerie = dRow["strtipdoc"].ToString();

                dRow["lngagr"] = this.GetGroupingId(sSerie, sVersion_PagosBySerie);
                // The XML flag, the connection type "General" and strserscr 0 are fixed for every
                // row built here.
                dRow["blnxml"] = true;

                dRow["lngvldtdno"] = System.DBNull.Value;

                dRow["strtipconld"] = "General";
                dRow["strserscr"] = 0;

                // The row enters proc_mta_cfd_join only after every column is set. A failure above
                // therefore leaves no partial header row in the table.
                dRow.Table.Rows.Add(dRow);
            }
            catch (Exception oEx)
            {
                // As in the complement loader, the caller receives a plain Exception with only the
                // original message.
                throw new Exception(oEx.Message);
            }

            // The returned value equals the lngprm of the row just added, so it can identify that
            // header row in later links.
            return iColsId;
        }

    }
}
