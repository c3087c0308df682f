/*
 * Copies one Cfd33 Comprobante into rows of the class's shared dataSet tables. It draws on the
 * deserialized entity and on a parsed schema DataSet. AddComprobanteRow builds a single
 * CFDI_COMPROBANTE header row from entity properties and from the first rows of the schema's
 * X509Data and Comprobante tables, then returns the id it assigned. AddComplementRows walks the
 * complement's XML elements. For every pago10:Pagos element it writes one CFDI_COMPLEMENTO_PAGOS
 * row, one CFDI_COMPLEMENTO_PAGOS_DR row per matching detail element, and
 * CFDI_COMPLEMENTO_PAGOS_DR_IMPUESTO rows beneath those. Every new id is the target table's
 * current row count plus one, so the rows link to each other only through those counters and
 * through the aux header id the caller passes in.
 */
using CFDlibSerializer.Entities.Cfd33;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Data;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Esta clase se encarga de gestionar los datos que se van a procesar directamente.
    /// Sustituye a clases como CLS_LS_CARGA_ARCHIVOS, CLS_CFD_COMPLEMENTO, CLS_CFD_CEDULA_*, CLS_CFD_ADDENDA y CLS_CFD_SECURITY
    /// </summary>
    public partial class CLS_LoaderDataSet
    {
        #region  Procesar_Complemento

        /// <summary>
        /// Agrega la informacion del Complemento a la BD
        /// </summary>
        /// <param name="CEntidad">Entidad Comprobante que sera procesada</param>
        /// <param name="aux">auxiliar con referencia al comprobante principal al que hace referencia este complemento</param>
        private void AddComplementRows(Comprobante CEntidad, int aux)
        {
            // Any failure inside ends in the catch block, such as a null Complemento, a missing
            // table or column, or a failed Convert call. Rows already added before the failure
            // stay in their tables.
            try
            {
                // Only Complemento.Any is null-checked. Complemento itself is read directly, so a
                // comprobante without it reaches the catch block. An empty Any list writes nothing
                // at all.
                if (CEntidad.Complemento.Any != null && CEntidad.Complemento.Any.Count > 0)//Validamos que la estructura del CFD tenga nodo(s) complemento y que tenga el nodo que necesitamos
                {

                    // Holds the lowercased name of whichever attribute is being matched. Every
                    // attribute loop below reuses it, so its value carries no meaning from one
                    // loop to the next.
                    string xsSA = string.Empty;
                    foreach (XmlElement xmlElement in CEntidad.Complemento.Any)
                    {
                        // This compares the element's qualified name case-sensitively, so only
                        // elements written with exactly this prefix and local name are loaded.
                        // Every other complement element is skipped. Several matching elements in
                        // one Any list each produce their own full set of rows.
                        if (xmlElement.Name == "pago10:Pagos")
                        {
                            /*Creamos un datarow para asignar los datos correspondientes.*/
                            int inPrincipal = dataSet.Tables["CFDI_COMPLEMENTO_PAGOS"].Rows.Count + 1;

                            // NewRow builds a detached row with the table's schema, and Rows does
                            // not count it until the Add call further down. That is why
                            // inPrincipal was computed from the count before this row exists: with
                            // 3 rows already present, inPrincipal is 4.
                            DataRow rowPagos = dataSet.Tables["CFDI_COMPLEMENTO_PAGOS"].NewRow();
                            rowPagos["CCP_CFDI_COMPLEMENTO_PAGO_ID"] = DBNull.Value;
                            // The counter value becomes this row's CCP_COMPLEMENTO_ID. It is
                            // reused as CPD_CCP_COMPROBANTE_ID on each detail row, which is the
                            // only link between the two tables.
                            rowPagos["CCP_COMPLEMENTO_ID"] = inPrincipal;
                            rowPagos["CCP_FECHA_MODIFICACION"] = DateTime.Now;
                            rowPagos["CCP_USUARIO_MODIFICACION"] = DBNull.Value;
                            rowPagos["CCP_USUARIO_MODIFICACION"] = gUsuario.Login;
                            rowPagos["CCP_COMENTARIOS"] = DBNull.Value;
                            rowPagos["CCP_ADJUNTO"] = DBNull.Value;
                            // Fixed defaults for a new row are ACTIVO and CONTROL at 0 and
                            // ESTATUS_ID at 1. The detail and tax rows below set the same trio.
                            rowPagos["CCP_ACTIVO"] = 0;
                            rowPagos["CCP_CONTROL"] = 0;
                            rowPagos["CCP_ESTATUS_ID"] = 1;
                            // aux is stored exactly as the caller passes it and is not looked up
                            // in CFDI_COMPROBANTE.
                            rowPagos["CCP_COMPROBANTE_ID"] = aux;

                            // Reads the attributes of the Pagos element itself. Each lowercased
                            // name is tested against the chain of StringLookup.wk expressions, and
                            // on a match the value goes into the column chosen by the paired
                            // expression. Names that match no branch are ignored, so an absent
                            // attribute leaves its column at the row's default.
                            foreach (XmlAttribute satAttribute in xmlElement.Attributes)
                            {
                                // Lowercasing makes the test ignore the case of the attribute name
                                // in the XML. A compared expression can therefore only match if it
                                // is itself lowercase.
                                xsSA = satAttribute.Name.ToLower();
                                if (xsSA == StringLookup.wk(996417855))
                                {
                                    // Convert.ToInt32 throws on text that is not an integer, which
                                    // aborts the whole method through the catch block. The string
                                    // branches store the raw text unchanged.
                                    rowPagos[StringLookup.wk(996532407)] = Convert.ToInt32(satAttribute.Value);
                                }
                                else if (xsSA == StringLookup.wk(996417831))
                                {
                                    rowPagos[StringLookup.wk(996532319)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418256))
                                {
                                    rowPagos[StringLookup.wk(996532296)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418241))
                                {
                                    rowPagos[StringLookup.wk(996532345)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418284))
                                {
                                    rowPagos[StringLookup.wk(996532324)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418193))
                                {
                                    rowPagos[StringLookup.wk(996532233)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418225))
                                {
                                    rowPagos[StringLookup.wk(996532265)] = Convert.ToInt32(satAttribute.Value);
                                }
                                else if (xsSA == StringLookup.wk(996418143))
                                {
                                    // Convert.ToDecimal parses with the current culture. A value
                                    // written as 1500.50 is read as fifteen hundred and a half
                                    // only under a culture whose decimal separator is a dot.
                                    rowPagos[StringLookup.wk(996532695)] = Convert.ToDecimal(satAttribute.Value);
                                }
                                else if (xsSA == StringLookup.wk(996418123))
                                {
                                    rowPagos[StringLookup.wk(996532675)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418167))
                                {
                                    rowPagos[StringLookup.wk(996532719)] = Convert.ToDecimal(satAttribute.Value);
                                }
                                else if (xsSA == StringLookup.wk(996418152))
                                {
                                    rowPagos[StringLookup.wk(996471460)] = satAttribute.Value;
                                }
                                else if (xsSA == StringLookup.wk(996418074))
                                {
                                    rowPagos[StringLookup.wk(996427628)] = satAttribute.Value;
                                }
                            }
                            // GetElementsByTagName searches every descendant of the Pagos element
                            // by qualified name, not just its direct children. All matches write
                            // into the same single rowPagos, so when several groups match, the
                            // last one processed overwrites the columns set by earlier ones.
                            foreach (XmlNode nodeGrupo in xmlElement.GetElementsByTagName(StringLookup.wk(996418054)))
                            {
                                foreach (XmlAttribute satAttribute in nodeGrupo.Attributes)
                                {
                                    xsSA = satAttribute.Name.ToLower();
                                    // Only this one attribute of the group itself is kept. The
                                    // same key is tested again in the third and fourth groups, but
                                    // each of those writes it to a different column.
                                    if (xsSA == StringLookup.wk(996418099))
                                    {
                                        rowPagos[StringLookup.wk(996532704)] = satAttribute.Value;
                                    }
                                }
                                // ChildNodes holds only direct children, including text and
                                // comment nodes. Those nodes fail the name test and are skipped.
                                foreach (XmlNode nodeHijo in nodeGrupo.ChildNodes)
                                {
                                    // Each direct child with this name contributes up to ten
                                    // attributes. Several such children overwrite the same ten
                                    // columns, so the last one wins.
                                    if (nodeHijo.Name == StringLookup.wk(996418088))
                                    {
                                        foreach (XmlAttribute satAttribute in nodeHijo.Attributes)
                                        {
                                            xsSA = satAttribute.Name.ToLower();
                                            // The same ten attribute keys are tested for the
                                            // children of the third and fourth groups, but each
                                            // group maps them into its own set of columns.
                                            if (xsSA == StringLookup.wk(996418514))
                                            {
                                                rowPagos[StringLookup.wk(996532623)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418502))
                                            {
                                                rowPagos[StringLookup.wk(996532669)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418545))
                                            {
                                                rowPagos[StringLookup.wk(996532642)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418460))
                                            {
                                                rowPagos[StringLookup.wk(996532551)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418446))
                                            {
                                                rowPagos[StringLookup.wk(996532595)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418494))
                                            {
                                                rowPagos[StringLookup.wk(996532509)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418477))
                                            {
                                                rowPagos[StringLookup.wk(996532486)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418397))
                                            {
                                                rowPagos[StringLookup.wk(996532528)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418384))
                                            {
                                                rowPagos[StringLookup.wk(996532957)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418373))
                                            {
                                                rowPagos[StringLookup.wk(996532940)] = satAttribute.Value;
                                            }
                                        }
                                    }
                                }
                            }
                            // The second group reads only two attributes and has no child loop.
                            foreach (XmlNode nodeGrupo in xmlElement.GetElementsByTagName(StringLookup.wk(996418418)))
                            {
                                foreach (XmlAttribute satAttribute in nodeGrupo.Attributes)
                                {
                                    xsSA = satAttribute.Name.ToLower();
                                    if (xsSA == StringLookup.wk(996418330))
                                    {
                                        rowPagos[StringLookup.wk(996532979)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996418311))
                                    {
                                        rowPagos[StringLookup.wk(996532885)] = satAttribute.Value;
                                    }
                                }
                            }
                            // The third group has the same shape as the first: group attributes
                            // first, then the ten child attributes, each written to columns of its
                            // own.
                            foreach (XmlNode nodeGrupo in xmlElement.GetElementsByTagName(StringLookup.wk(996418352)))
                            {
                                foreach (XmlAttribute satAttribute in nodeGrupo.Attributes)
                                {
                                    xsSA = satAttribute.Name.ToLower();
                                    if (xsSA == StringLookup.wk(996418099))
                                    {
                                        rowPagos[StringLookup.wk(996532915)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996418330))
                                    {
                                        rowPagos[StringLookup.wk(996532896)] = satAttribute.Value;
                                    }
                                }
                                foreach (XmlNode nodeHijo in nodeGrupo.ChildNodes)
                                {
                                    if (nodeHijo.Name == StringLookup.wk(996418088))
                                    {
                                        foreach (XmlAttribute satAttribute in nodeHijo.Attributes)
                                        {
                                            xsSA = satAttribute.Name.ToLower();
                                            if (xsSA == StringLookup.wk(996418514))
                                            {
                                                rowPagos[StringLookup.wk(996532805)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418502))
                                            {
                                                rowPagos[StringLookup.wk(996532849)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418545))
                                            {
                                                rowPagos[StringLookup.wk(996532756)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418460))
                                            {
                                                rowPagos[StringLookup.wk(996532791)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418446))
                                            {
                                                rowPagos[StringLookup.wk(996532769)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418494))
                                            {
                                                rowPagos[StringLookup.wk(996533193)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418477))
                                            {
                                                rowPagos[StringLookup.wk(996533232)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418397))
                                            {
                                                rowPagos[StringLookup.wk(996533144)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418384))
                                            {
                                                rowPagos[StringLookup.wk(996533123)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418373))
                                            {
                                                rowPagos[StringLookup.wk(996533168)] = satAttribute.Value;
                                            }
                                        }
                                    }
                                }
                            }
                            // The fourth group reads four attributes of its own, two of them keyed
                            // the same as in the third group, before its children's ten
                            // attributes.
                            foreach (XmlNode nodeGrupo in xmlElement.GetElementsByTagName(StringLookup.wk(996420827)))
                            {
                                foreach (XmlAttribute satAttribute in nodeGrupo.Attributes)
                                {
                                    xsSA = satAttribute.Name.ToLower();
                                    if (xsSA == StringLookup.wk(996418099))
                                    {
                                        rowPagos[StringLookup.wk(996533077)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996418330))
                                    {
                                        rowPagos[StringLookup.wk(996533118)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996420802))
                                    {
                                        rowPagos[StringLookup.wk(996533023)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996420856))
                                    {
                                        rowPagos[StringLookup.wk(996533001)] = satAttribute.Value;
                                    }
                                }
                                foreach (XmlNode nodeHijo in nodeGrupo.ChildNodes)
                                {
                                    if (nodeHijo.Name == StringLookup.wk(996418088))
                                    {
                                        foreach (XmlAttribute satAttribute in nodeHijo.Attributes)
                                        {
                                            xsSA = satAttribute.Name.ToLower();
                                            if (xsSA == StringLookup.wk(996418514))
                                            {
                                                rowPagos[StringLookup.wk(996533040)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418502))
                                            {
                                                rowPagos[StringLookup.wk(996535512)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418545))
                                            {
                                                rowPagos[StringLookup.wk(996535543)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418460))
                                            {
                                                rowPagos[StringLookup.wk(996535446)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418446))
                                            {
                                                rowPagos[StringLookup.wk(996535484)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418494))
                                            {
                                                rowPagos[StringLookup.wk(996535456)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418477))
                                            {
                                                rowPagos[StringLookup.wk(996535363)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418397))
                                            {
                                                rowPagos[StringLookup.wk(996535399)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418384))
                                            {
                                                rowPagos[StringLookup.wk(996535310)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996418373))
                                            {
                                                rowPagos[StringLookup.wk(996535351)] = satAttribute.Value;
                                            }
                                        }
                                    }
                                }
                            }
                            /*Agregamos el row completo a la tabla destino*/
                            rowPagos.Table.Rows.Add(rowPagos);

                            // The Pagos row was added to its table just above. If a detail
                            // conversion below throws, that row and any detail rows added earlier
                            // stay in the DataSet, while the failing detail row does not.
                            foreach (XmlNode nodeDetalle in xmlElement.GetElementsByTagName(StringLookup.wk(996420843)))
                            {
                                // Computed fresh for each detail element from
                                // CFDI_COMPLEMENTO_PAGOS_DR's count. Each detail row is added at
                                // the end of its iteration, so the next detail sees a count one
                                // higher: two details after an empty table get 1 and 2.
                                int inSecunadaria = dataSet.Tables["CFDI_COMPLEMENTO_PAGOS_DR"].Rows.Count + 1;
                                DataRow rowPagosDR = dataSet.Tables["CFDI_COMPLEMENTO_PAGOS_DR"].NewRow();
                                rowPagosDR["CPD_CFDI_COMPLEMENTO_PAGO_DR_ID"] = DBNull.Value;
                                rowPagosDR["CPD_COMPLEMENTO_ID"] = inSecunadaria;
                                rowPagosDR["CCP_FECHA_MODIFICACION"] = DateTime.Now;
                                rowPagosDR["CPD_USUARIO_MODIFICACION"] = DBNull.Value;
                                rowPagosDR["CPD_USUARIO_MODIFICACION"] = gUsuario.Login;
                                rowPagosDR["CPD_COMENTARIOS"] = DBNull.Value;
                                rowPagosDR["CPD_ADJUNTO"] = DBNull.Value;
                                rowPagosDR["CPD_ACTIVO"] = 0;
                                rowPagosDR["CPD_CONTROL"] = 0;
                                rowPagosDR["CPD_ESTATUS_ID"] = 1;
                                // Links the detail row to its parent through inPrincipal, the
                                // counter value given to the Pagos row above, not through aux.
                                rowPagosDR["CPD_CCP_COMPROBANTE_ID"] = inPrincipal;

                                // Three of the six recognized detail attributes go through
                                // Convert.ToDecimal. A malformed amount therefore stops the method
                                // with earlier rows already added.
                                foreach (XmlAttribute satAttribute in nodeDetalle.Attributes)
                                {
                                    xsSA = satAttribute.Name.ToLower();
                                    if (xsSA == StringLookup.wk(996420757))
                                    {
                                        rowPagosDR[StringLookup.wk(996535768)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996420798))
                                    {
                                        rowPagosDR[StringLookup.wk(996535745)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996420772))
                                    {
                                        rowPagosDR[StringLookup.wk(996535783)] = Convert.ToDecimal(satAttribute.Value);
                                    }
                                    else if (xsSA == StringLookup.wk(996420687))
                                    {
                                        rowPagosDR[StringLookup.wk(996535698)] = satAttribute.Value;
                                    }
                                    else if (xsSA == StringLookup.wk(996420732))
                                    {
                                        rowPagosDR[StringLookup.wk(996535743)] = Convert.ToDecimal(satAttribute.Value);
                                    }
                                    else if (xsSA == StringLookup.wk(996420706))
                                    {
                                        rowPagosDR[StringLookup.wk(996535717)] = Convert.ToDecimal(satAttribute.Value);
                                    }
                                }
                                // Each direct child of the detail element with the matching name
                                // becomes one tax row. The detail row itself is only added after
                                // this loop ends.
                                foreach (XmlNode nodeHijo in nodeDetalle.ChildNodes)
                                {
                                    if (nodeHijo.Name == StringLookup.wk(996420623))
                                    {
                                        // NewRow does not add to Rows, so reading the count after
                                        // it still yields the existing row count plus one. The
                                        // order of these two lines does not change the number.
                                        DataRow rowImpuestoDR = dataSet.Tables["CFDI_COMPLEMENTO_PAGOS_DR_IMPUESTO"].NewRow();
                                        int inSecundaria2 = dataSet.Tables["CFDI_COMPLEMENTO_PAGOS_DR_IMPUESTO"].Rows.Count + 1;
                                        rowImpuestoDR["CDI_CFDI_COMPLEMENTO_PAGOS_DR_IMPUESTO_ID"] = DBNull.Value;
                                        rowImpuestoDR["CDI_COMPLEMENTO_ID"] = inSecundaria2;
                                        rowImpuestoDR["CCP_FECHA_MODIFICACION"] = DateTime.Now;
                                        rowImpuestoDR["CDI_USUARIO_MODIFICACION"] = DBNull.Value;
                                        rowImpuestoDR["CDI_USUARIO_MODIFICACION"] = gUsuario.Login;
                                        rowImpuestoDR["CDI_REFERENCIA"] = DBNull.Value;
                                        rowImpuestoDR["CDI_ADJUNTO"] = DBNull.Value;
                                        rowImpuestoDR["CDI_ACTIVO"] = 0;
                                        rowImpuestoDR["CDI_CONTROL"] = 0;
                                        rowImpuestoDR["CDI_ESTATUS_ID"] = 1;
                                        // Points the tax row at its detail row through
                                        // inSecunadaria, the counter value just given to that
                                        // detail row's CPD_COMPLEMENTO_ID.
                                        rowImpuestoDR["CDI_CPD_COMPLEMENTO_PAGOS_DR_ID"] = inSecunadaria;

                                        // Four attributes are mapped here, all stored as raw text
                                        // with no conversion.
                                        foreach (XmlAttribute satAttribute in nodeHijo.Attributes)
                                        {
                                            xsSA = satAttribute.Name.ToLower();
                                            if (xsSA == StringLookup.wk(996420650))
                                            {
                                                rowImpuestoDR[StringLookup.wk(996535634)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996421086))
                                            {
                                                rowImpuestoDR[StringLookup.wk(996535622)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996421073))
                                            {
                                                rowImpuestoDR[StringLookup.wk(996535673)] = satAttribute.Value;
                                            }
                                            else if (xsSA == StringLookup.wk(996421057))
                                            {
                                                rowImpuestoDR[StringLookup.wk(996535657)] = satAttribute.Value;
                                            }
                                        }
                                        // Tax rows enter their table before the detail row they
                                        // reference is added. The link between them is only the
                                        // stored counter value.
                                        rowImpuestoDR.Table.Rows.Add(rowImpuestoDR);
                                    }
                                }
                                // Adding the detail row here, after its tax loop, raises the table
                                // count so the next detail element's inSecunadaria is one higher.
                                rowPagosDR.Table.Rows.Add(rowPagosDR);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The new exception carries only the message, with no InnerException. Callers
                // cannot catch by the original type, such as FormatException, and do not get the
                // original stack trace.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Agrega la informacion del CFD a la BD
        /// </summary>
        /// <param name="e">Entidad del comprobante que se va a procesar, no debe ser nulo</param>
        /// <param name="cdsSchema">Schema de los Xml de la carga actual. No debe ser nulo o contener elementos basura, borrar si es preciso</param>
        /// <param name="xmlFileName">Nombre del archivo Xml que esta siendo procesado</param>
        private int AddComprobanteRow(Comprobante e, DataSet cdsSchema, string xmlFileName)
        {
			// Stays 0 unless the row is completed. Because the catch block rethrows, the method
			// either returns lastId or throws.
			var retvalue = default(int);
			try
			{

				// The next header id is the current CFDI_COMPROBANTE row count plus one, so with 5
				// rows loaded it is 6. It is computed before the new row is added.
				int lastId = dataSet.Tables["CFDI_COMPROBANTE"].Rows.Count + 1;

				DataRow rowCabecero = dataSet.Tables["CFDI_COMPROBANTE"].NewRow();
				// The same value fills CCO_COMPROBANTE_ID and CCO_COMPLEMENTO_ID and becomes the
				// return value. A caller can pass it as aux to AddComplementRows to tie complement
				// rows to this header.
				rowCabecero["CCO_COMPROBANTE_ID"] = lastId;
				rowCabecero["CCO_CFDI_COMPROBANTE_ID"] = DBNull.Value;
				rowCabecero["CCO_COMPLEMENTO_ID"] = lastId;
				rowCabecero["CCO_FECHA_MODIFICACION"] = DateTime.Now;
				rowCabecero["CCO_USUARIO_MODIFICACION"] = DBNull.Value;
				rowCabecero["CCO_USUARIO_MODIFICACION"] = gUsuario.Login;
				rowCabecero["CCO_COMENTARIOS"] = DBNull.Value;
				rowCabecero["CCO_ADJUNTO"] = DBNull.Value;
				rowCabecero["CCO_ACTIVO"] = 0;
				rowCabecero["CCO_CONTROL"] = 0;
				rowCabecero["CCO_ESTATUS_ID"] = 1;
				rowCabecero["CCO_SERIE"] = e.Serie;
				rowCabecero["CCO_VERSION"] = e.Version;
				// NormalizeCode receives the text form of TipoDeComprobante. Its result is read
				// back later as input to GetGroupingId, so it must be set before that step.
				rowCabecero["CCO_TIPO_COMPROBANTE_FK"] = NormalizeCode(e.TipoDeComprobante.ToString());
				rowCabecero["CCO_FOLIO"] = e.Folio;

				// Only the first row of the schema's X509Data table is read, and an empty table or
				// a missing fechacert column ends in the catch block. DateTime.Parse is used here
				// only to inspect Kind.
				DateTime FechaAux = DateTime.Parse(cdsSchema.Tables["X509Data"].Rows[0]["fechacert"].ToString());
				// Kind is Unspecified when the text carries neither an offset nor Z. With an
				// offset, Parse returns a Local time, so the text is reparsed as DateTimeOffset
				// and UtcDateTime turns the wall time plus offset into UTC. Without an offset, the
				// value is stored as written.
				if (FechaAux.Kind != DateTimeKind.Unspecified)
				{
					rowCabecero["fechacert"] = DateTimeOffset.Parse(cdsSchema.Tables["X509Data"].Rows[0]["fechacert"].ToString()).UtcDateTime;
				}
				else
				{
					rowCabecero["fechacert"] = DateTime.Parse(cdsSchema.Tables["X509Data"].Rows[0]["fechacert"].ToString());
				}
				// The same rule applies to Fecha, which is read from the first row of the schema's
				// Comprobante table rather than from the entity.
				FechaAux = DateTime.Parse(cdsSchema.Tables["Comprobante"].Rows[0]["Fecha"].ToString());
				if (FechaAux.Kind != DateTimeKind.Unspecified)
				{
					rowCabecero["CCO_FECHA"] = DateTimeOffset.Parse(cdsSchema.Tables["Comprobante"].Rows[0]["Fecha"].ToString()).UtcDateTime;
				}
				else
				{
					rowCabecero["CCO_FECHA"] = DateTime.Parse(cdsSchema.Tables["Comprobante"].Rows[0]["Fecha"].ToString());
				}
				// Emisor and Receptor are dereferenced without checks, so a comprobante missing
				// either one ends in the catch block.
				rowCabecero["CCO_EMISOR_RFC"] = e.Emisor.Rfc;
				rowCabecero["CCO_RECEPTOR_RFC"] = e.Receptor.Rfc;
				rowCabecero["CCO_TOTAL"] = Convert.ToDouble(e.SubTotal);
				rowCabecero["CCO_IMPORTE"] = Convert.ToDouble(e.Total);
				// This value does not survive: the sum of concept discounts replaces it further
				// down, before the row is added.
				rowCabecero["CCO_DESCUENTO"] = Convert.ToDouble(e.Descuento);
				// Taken from the schema's X509Data row, so cdsSchema must expose a CCO_SELLO_SAT
				// column in that table.
				rowCabecero["CCO_SELLO_SAT"] = cdsSchema.Tables["X509Data"].Rows[0]["CCO_SELLO_SAT"].ToString();
				// This column receives the file name passed in by the caller.
				rowCabecero["CCO_NO_CERTIFICADO_SAT"] = xmlFileName;

				double montoIva = 0;
				// Traslados must be non-null whenever Impuestos is set, because its Count is read
				// directly.
				if (e.Impuestos != null && e.Impuestos.Traslados.Count > 0)
				{
					foreach (ComprobanteImpuestosTraslado satTran in e.Impuestos.Traslados)
					{
						// Only transfers whose Impuesto text is exactly IVA are summed. With IVA
						// transfers of 160 and 40 plus one other tax of 30, montoIva is 200. With
						// no Impuestos the stored value is 0.
						if (satTran.Impuesto.ToString() == "IVA")
						{
							montoIva += Convert.ToDouble(satTran.Importe);
						}
					}
				}
				rowCabecero["CCO_CAMPO_PERSONALIZADO1"] = montoIva;

				// Picks the date that sets the period. TipoFecha equal to CERTIFICACION, or empty,
				// picks fechacert; any other value picks CCO_FECHA. Both columns are set above, so
				// this line must follow them. TipoFecha must not be null, since Equals is called
				// on it before the IsNullOrEmpty test.
				DateTime miPeriodo = (LoaderSettings.TipoFecha.Equals("CERTIFICACION")) ? Convert.ToDateTime(rowCabecero["fechacert"]) : (string.IsNullOrEmpty(LoaderSettings.TipoFecha) ? Convert.ToDateTime(rowCabecero["fechacert"]) : Convert.ToDateTime(rowCabecero["CCO_FECHA"]));

				rowCabecero["CCO_NOMBRE_EMISOR"] = e.Emisor.Nombre;
				rowCabecero["CCO_NOMBRE_RECEPTOR"] = e.Receptor.Nombre;
				// CCO_PERIODO gets the year of the chosen date. CCO_CERTIFICADO_SAT gets what
				// GetSpanishMonthName returns for that same date.
				rowCabecero["CCO_PERIODO"] = miPeriodo.Year;
				rowCabecero["CCO_CERTIFICADO_SAT"] = GetSpanishMonthName(miPeriodo);
				// A null or empty currency is stored as an empty string rather than DBNull.
				// FormaPago, MetodoPago and LugarExpedicion below follow the same pattern.
				rowCabecero["CCO_MONEDA"] = (!string.IsNullOrEmpty(e.Moneda) ? e.Moneda : string.Empty);

				if (e.TipoCambio != null)
				{
					if (!string.IsNullOrEmpty(e.TipoCambio.ToString()))
					{
						double nrTipoCambio;
						if (double.TryParse(e.TipoCambio.ToString(), out nrTipoCambio))
						{
							rowCabecero["CCO_TIPO_CAMBIO"] = Convert.ToDouble(e.TipoCambio);
						}
					}
				}
				rowCabecero["CCO_FORMA_PAGO"] = (!string.IsNullOrEmpty(e.FormaPago) ? e.FormaPago : string.Empty);
				rowCabecero["CCO_METODO_PAGO"] = (!string.IsNullOrEmpty(e.MetodoPago) ? e.MetodoPago : string.Empty);
				rowCabecero["CCO_TC_SAT"] = 0;
				rowCabecero["CCO_LUGAR_EXPEDICION"] = (!string.IsNullOrEmpty(e.LugarExpedicion) ? e.LugarExpedicion : string.Empty);
				// ClassifyRelation reads both the entity and the schema DataSet. Its result is
				// stored first so that the next line can read it back as text.
				rowCabecero["CCO_FORMA_DE_PAGO"] = ClassifyRelation(e, cdsSchema);
				var srFechaEmision = rowCabecero["CCO_FORMA_DE_PAGO"].ToString();
				var srFechaCertificacion = rowCabecero["CCO_TIPO_COMPROBANTE_FK"].ToString();
				// GetGroupingId takes the text of two columns just written, in this order: the
				// ClassifyRelation result, then the normalized type code. CCO_ESTADO_SAT is then
				// fixed to true.
				rowCabecero["CCO_ESTADO"] = GetGroupingId(srFechaEmision, srFechaCertificacion);
				rowCabecero["CCO_ESTADO_SAT"] = true;

				// Error CPS: Se leen los descuentos personalizados del comprobante.
				double nrDescuentoPersonalizado = 0;
				// Sums the Descuento of every concept, skipping zeros, so discounts of 10, 0 and
				// 2.5 give 12.5. Conceptos is read without a null check.
				for (int i = 0; i < e.Conceptos.Count; i++)
				{
					nrDescuentoPersonalizado += (e.Conceptos[i].Descuento != 0) ? Convert.ToDouble(e.Conceptos[i].Descuento) : 0;
				}
				// Replaces the e.Descuento value written earlier, so the stored discount is the
				// concept total computed just above.
				rowCabecero["CCO_DESCUENTO"] = nrDescuentoPersonalizado;
				rowCabecero["CCO_FORMA_PAGO_FK"] = StringLookup.wk(996436961);
				rowCabecero["CCO_TC_SAT"] = 0;
				// The header row joins its table only here, at the end. Any exception above leaves
				// CFDI_COMPROBANTE untouched, and the next call computes the same lastId again.
				rowCabecero.Table.Rows.Add(rowCabecero);

				retvalue = lastId;
			}
			catch (Exception ex)
			{
				// Rethrows with the message only, as in AddComplementRows, so the original
				// exception type and stack trace do not reach the caller.
				throw new Exception(ex.Message);
			}
			return retvalue;
		}

        #endregion

    }
}
