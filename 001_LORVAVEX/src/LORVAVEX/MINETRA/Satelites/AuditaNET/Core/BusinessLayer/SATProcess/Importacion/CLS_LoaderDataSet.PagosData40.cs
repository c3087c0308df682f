/*
 * Reads the payment complements embedded in an invoice's Complemento and spreads them over several
 * tables of the shared dataSet. LoadComplementData walks each XML element whose prefix passes a
 * check. For each one it writes a row per summary node, then a row per payment, and under each
 * payment a row per related document with that document's tax rows, plus the payment's own tax
 * rows. Every row comes from NewComplementRow, which numbers it from the table's current row count
 * and fills audit columns; the caller must add the row to its table. SetDocumentTaxValues and
 * SetPaymentTaxName copy or translate tax attributes into those rows, and child rows point to
 * their parent through the id captured when the parent row was built.
 */
using System;
using System.Xml;
using System.Data;
using System.Windows.Forms;

using static LORVAVEX.PROCNASA.GLOBAL;
using CFDlibSerializer.Entities.Cfd40;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Takes the parsed voucher, factura and doc, and returns nothing; all output goes into
        /// dataSet tables, and the last invoice row may be updated in place. factura is both the
        /// document key written into child rows and, minus one, a row index into the invoice table.
        /// doc is the linked-document key handed to InsertGenericDOC for extra documents.
        /// </summary>
        private void LoadComplementData(Comprobante Fac, Int32 factura, Int32 doc)
        {
            try
            {
                // A null or empty Any array means there are no complement elements, so nothing is
                // written.
                if (Fac.Complemento.Any != null && Fac.Complemento.Any.Length > 0)
                {
                    String sLocName;
                    String prefijo = string.Empty;
                    Int32 id;
                    // cveDocumento starts as factura for each element and may be replaced by
                    // InsertGenericDOC for later payments. cvePago and cveDocumentoRelacionado
                    // hold the ids of the latest payment row and related-document row, which serve
                    // as parent keys for their tax rows.
                    Int32 cveDocumento;
                    Int32 cveDocumentoVinculado;
                    Int32 cvePago;
                    Int32 cveDocumentoRelacionado;
                    Int16 numComplemento;
                    DateTime fechaPago;
                    Decimal montoPago;
                    String noFactura;
                    String descripcion;
                    DataRow dro, droPago, droDocumento, droImpuesto;
                    // Prefixes are accepted by a substring test against this looked-up string. An
                    // element with no prefix always passes, because String.Contains returns true
                    // for an empty string.
                    String nombreObj = StringLookup.wk(996535034);
                    foreach (XmlElement element in Fac.Complemento.Any)
                    {
                        prefijo = element.Prefix;
                        //Validar si existe el namespace del nodo para saber si incluir los complementos
                        if (nombreObj.Contains(prefijo))
                        {
                            // A non-empty prefix gets a looked-up suffix appended, so that prefijo
                            // plus a looked-up local name is compared with qualified node names as
                            // written in the XML, both by GetElementsByTagName and by the Name
                            // tests below. An empty prefix leaves names unqualified.
                            if (prefijo != string.Empty)
                            {
                                prefijo = prefijo + StringLookup.wk(996421258);
                            }
                            else
                            {
                                prefijo = string.Empty;
                            }

                            // GetElementsByTagName finds summary nodes at any depth beneath the
                            // element, not only among its direct children.
                            XmlNodeList xmlResumen = element.GetElementsByTagName(prefijo + StringLookup.wk(996535021));
                            if (xmlResumen.Count == 0)
                            {
                                xmlResumen = element.GetElementsByTagName(prefijo + StringLookup.wk(996535021));
                            }

                            // Both keys are reset for each accepted element, so extra documents
                            // created for one element do not carry over to the next.
                            cveDocumento = factura;
                            cveDocumentoVinculado = doc;
                            //Iniciando en cero el orden de los complementos de pago
                            numComplemento = 0;

                            foreach (XmlNode xmlProp in xmlResumen)
                            {
                                // One row per summary node, linked to the current document key;
                                // the id returned here is not used again.
                                dro = NewComplementRow(StringLookup.wk(996485602), out id);
                                dro[StringLookup.wk(996485817)] = cveDocumento;

                                foreach (XmlAttribute xmlCampo in xmlProp.Attributes)
                                {
                                    // Attribute names are lowercased before comparison, so a
                                    // looked-up key can only match if it is lowercase itself.
                                    // Unrecognised attributes are ignored, and columns with no
                                    // matching attribute keep the values NewComplementRow gave
                                    // them.
                                    sLocName = xmlCampo.Name.ToLower();
                                    if (sLocName == StringLookup.wk(996534943))
                                        dro[StringLookup.wk(996535132)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996534917))
                                        dro[StringLookup.wk(996535106)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996534955))
                                        dro[StringLookup.wk(996535144)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996534864))
                                        dro[StringLookup.wk(996535053)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996534898))
                                        dro[StringLookup.wk(996535087)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996534800))
                                        dro[StringLookup.wk(996537549)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996534835))
                                        dro[StringLookup.wk(996537584)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996535250))
                                        dro[StringLookup.wk(996537487)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996535285))
                                        dro[StringLookup.wk(996537522)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996535188))
                                        dro[StringLookup.wk(996537425)] = xmlCampo.Value;
                                    else if (sLocName == StringLookup.wk(996535218))
                                        dro[StringLookup.wk(996537455)] = xmlCampo.Value;
                                }

                                //Agregar a la tabla la fila
                                dro.Table.Rows.Add(dro);
                            }

                            // Payment nodes are collected at any depth under the element as well.
                            XmlNodeList xmlPagos = element.GetElementsByTagName( prefijo + StringLookup.wk(996421250) );
                            if ( xmlPagos.Count == 0 )
                            {
                                xmlPagos = element.GetElementsByTagName( prefijo + StringLookup.wk(996421250) );
                            }

                            // Read once per element. factura is 1-based, so factura = 3 reads row
                            // index 2 of the invoice table. The value feeds the descriptions of
                            // any extra documents.
                            noFactura = dataSet.Tables[ StringLookup.wk(996429063) ].Rows[ factura - 1 ][ StringLookup.wk(996438229) ].ToString();
                            foreach ( XmlNode xmlPago in xmlPagos )
                            {
                                // cvePago receives this payment row's id and becomes the parent
                                // key of its related-document rows and payment-level tax rows.
                                droPago = NewComplementRow( StringLookup.wk(996498897), out cvePago );
                                // A fixed looked-up value is stored before any attribute is read.
                                droPago[ StringLookup.wk(996471460) ] = StringLookup.wk(996537369);

                                foreach ( XmlAttribute propiedad in xmlPago.Attributes )
                                {
                                    sLocName = propiedad.Name.ToLower();
                                    // Uses the same lowercase matching as the summary rows; each
                                    // recognised attribute is stored as its raw string.
                                    if ( sLocName == StringLookup.wk(996421303) )
                                        droPago[ StringLookup.wk(996411133) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421287) )
                                        droPago[ StringLookup.wk(996534511) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421204) )
                                        droPago[ StringLookup.wk(996534428) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421190) )
                                        droPago[ StringLookup.wk(996534414) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421236) )
                                        droPago[ StringLookup.wk(996534460) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421224) )
                                        droPago[ StringLookup.wk(996534448) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421141) )
                                        droPago[ StringLookup.wk(996534365) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996534468) )
                                        droPago[ StringLookup.wk(996421183) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421162) )
                                        droPago[ StringLookup.wk(996534343) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421591) )
                                        droPago[ StringLookup.wk(996534388) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421569) )
                                        droPago[ StringLookup.wk(996534302) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421611) )
                                        droPago[ StringLookup.wk(996534280) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421529) )
                                        droPago[ StringLookup.wk(996534326) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421514) )
                                        droPago[ StringLookup.wk(996534311) ] = propiedad.Value;
                                    else if ( sLocName == StringLookup.wk(996421564) )
                                        droPago[ StringLookup.wk(996534745) ] = propiedad.Value;
                                }

                                // numComplemento counts payments within this element: 0 for the
                                // first, 1 for the second, and so on.
                                if ( numComplemento == 0 )
                                {
                                    //El primer pago actualiza el documento actual
                                    DataTable facturas = dataSet.Tables[ StringLookup.wk(996429063) ];
                                    // Targets the last row currently in the invoice table. The two
                                    // copied columns come from the payment attributes just read.
                                    facturas.Rows[ facturas.Rows.Count - 1 ][ StringLookup.wk(996411133) ] = droPago[ StringLookup.wk(996411133) ];
                                    facturas.Rows[ facturas.Rows.Count - 1 ][ StringLookup.wk(996445237) ] = droPago[ StringLookup.wk(996534460) ];
                                }
                                else
                                {
                                    //Los pagos siguientes generan un documento adicional
                                    fechaPago = Convert.ToDateTime( droPago[ StringLookup.wk(996411133) ] );
                                    // Both values are read back from the payment row, so they
                                    // depend on the matching attributes having been present and
                                    // convertible. A failed conversion ends the whole load through
                                    // the catch below.
                                    montoPago = Convert.ToDecimal( droPago[ StringLookup.wk(996534460) ] );
                                    // For the second payment, numComplemento is 1, so the
                                    // description is built from noFactura and 1 with the looked-up
                                    // format.
                                    descripcion = string.Format( StringLookup.wk(996499184), noFactura, numComplemento );
                                    // cveDocumento and cveDocumentoVinculado are passed by
                                    // reference. Whatever InsertGenericDOC leaves in cveDocumento
                                    // becomes the key for this payment row and for later payments
                                    // of the same element, until it is changed again.
                                    InsertGenericDOC( ref cveDocumento, ref cveDocumentoVinculado, noFactura, descripcion, false, 0d, 0d, 0d, string.Empty, string.Empty, true, fechaPago, montoPago, StringLookup.wk(996537369), string.Empty, string.Empty );
                                }

                                // Set after the first-or-later branch so the payment links to the
                                // document chosen there.
                                droPago[ StringLookup.wk(996485817) ] = cveDocumento;
                                // Added before its children are built. NewComplementRow numbers
                                // rows from the table count, so adding each row before creating
                                // the next one in the same table keeps the ids distinct.
                                droPago.Table.Rows.Add( droPago );

                                // Only direct children of the payment are examined here, matched
                                // by qualified name.
                                foreach ( XmlNode xmlHijo in xmlPago.ChildNodes )
                                {
                                    if ( xmlHijo.Name == prefijo + StringLookup.wk(996421460) )
                                    {
                                        // cveDocumentoRelacionado receives this row's id and is
                                        // the parent key of the document-level tax rows below.
                                        droDocumento = NewComplementRow( StringLookup.wk(996498933), out cveDocumentoRelacionado );
                                        droDocumento[ StringLookup.wk(996485817) ] = cvePago;

                                        foreach ( XmlAttribute propiedad in xmlHijo.Attributes )
                                        {
                                            sLocName = propiedad.Name.ToLower();
                                            if ( sLocName == StringLookup.wk(996421501) )
                                                droDocumento[ StringLookup.wk(996534729) ] = Convert.ToString( propiedad.Value ).Trim();
                                            else if ( sLocName == StringLookup.wk(996421483) )
                                                droDocumento[ StringLookup.wk(996439853) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996421407) )
                                                droDocumento[ StringLookup.wk(996439841) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996421395) )
                                                droDocumento[ StringLookup.wk(996445748) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996537359) )
                                                droDocumento[ StringLookup.wk(996445733) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996419804) )
                                                droDocumento[ StringLookup.wk(996534754) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996419783) )
                                                droDocumento[ StringLookup.wk(996534669) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996419829) )
                                                droDocumento[ StringLookup.wk(996534715) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996419813) )
                                                droDocumento[ StringLookup.wk(996534699) ] = propiedad.Value;
                                            else if ( sLocName == StringLookup.wk(996537402) )
                                                droDocumento[ StringLookup.wk(996537384) ] = propiedad.Value;
                                        }
                                        droDocumento.Table.Rows.Add( droDocumento );

                                        // Document-level taxes: a taxes node that has children
                                        // holds groups, and children of a matching group become
                                        // tax rows.
                                        foreach ( XmlNode xmlImpuestos in xmlHijo.ChildNodes )
                                        {
                                            if ( xmlImpuestos.Name == prefijo + StringLookup.wk(996537814) && xmlImpuestos.HasChildNodes )
                                            {
                                                foreach ( XmlNode xmlGrupo in xmlImpuestos.ChildNodes )
                                                {
                                                    if ( xmlGrupo.Name == prefijo + StringLookup.wk(996537796) && xmlGrupo.HasChildNodes )
                                                    {
                                                        // Every child node of the group becomes a row,
                                                        // whatever its name, and SetDocumentTaxValues copies
                                                        // its attributes.
                                                        foreach ( XmlNode xmlRetencion in xmlGrupo.ChildNodes )
                                                        {
                                                            droImpuesto = NewComplementRow( StringLookup.wk(996498764), out id );
                                                            droImpuesto[ StringLookup.wk(996485817) ] = cveDocumentoRelacionado;
                                                            // Document-level retention and transfer rows both
                                                            // get this looked-up marker value. Payment-level
                                                            // rows get a different one, so the two kinds can be
                                                            // told apart in the same table.
                                                            droImpuesto[ StringLookup.wk(996419648) ] = StringLookup.wk(996537840);
                                                            SetDocumentTaxValues( droImpuesto, xmlRetencion );
                                                            droImpuesto.Table.Rows.Add( droImpuesto );
                                                        }
                                                    }
                                                    if ( xmlGrupo.Name == prefijo + StringLookup.wk(996537683) && xmlGrupo.HasChildNodes )
                                                    {
                                                        foreach ( XmlNode xmlTraslado in xmlGrupo.ChildNodes )
                                                        {
                                                            // Transfer rows go to a different table from
                                                            // retention rows, but they share the same parent key
                                                            // and the same attribute mapping.
                                                            droImpuesto = NewComplementRow( StringLookup.wk(996498860), out id );
                                                            droImpuesto[ StringLookup.wk(996485817) ] = cveDocumentoRelacionado;
                                                            droImpuesto[ StringLookup.wk(996419696) ] = StringLookup.wk(996537840);
                                                            SetDocumentTaxValues( droImpuesto, xmlTraslado );
                                                            droImpuesto.Table.Rows.Add( droImpuesto );
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    // Payment-level taxes sit directly under the payment and are
                                    // keyed to cvePago, not to a related-document id.
                                    if ( xmlHijo.Name == prefijo + StringLookup.wk(996537665) && xmlHijo.HasChildNodes )
                                    {
                                        foreach ( XmlNode xmlGrupo in xmlHijo.ChildNodes )
                                        {
                                            if ( xmlGrupo.Name == prefijo + StringLookup.wk(996537712) && xmlGrupo.HasChildNodes )
                                            {
                                                // Children of this group are not filtered by name,
                                                // unlike the transfer branch below.
                                                foreach ( XmlNode xmlRetencion in xmlGrupo.ChildNodes )
                                                {
                                                    droImpuesto = NewComplementRow( StringLookup.wk(996498764), out id );
                                                    droImpuesto[ StringLookup.wk(996485817) ] = cvePago;
                                                    // This is the payment-level marker value, distinct
                                                    // from the one written for document-level tax rows.
                                                    droImpuesto[ StringLookup.wk(996419648) ] = StringLookup.wk(996420990);

                                                    foreach ( XmlAttribute propiedad in xmlRetencion.Attributes )
                                                    {
                                                        sLocName = propiedad.Name.ToLower();
                                                        // A recognised code is translated through
                                                        // SetPaymentTaxName rather than copied; the other
                                                        // recognised attribute is stored raw.
                                                        if ( sLocName == StringLookup.wk(996537629) )
                                                            SetPaymentTaxName( droImpuesto, propiedad.Value );
                                                        else if ( sLocName == StringLookup.wk(996537613) )
                                                            droImpuesto[ StringLookup.wk(996417691) ] = propiedad.Value;
                                                    }
                                                    droImpuesto.Table.Rows.Add( droImpuesto );
                                                }
                                            }
                                            if ( xmlGrupo.Name == prefijo + StringLookup.wk(996537662) && xmlGrupo.HasChildNodes )
                                            {
                                                foreach ( XmlNode xmlTraslado in xmlGrupo.ChildNodes )
                                                {
                                                    // Only children with the expected qualified name
                                                    // become rows; any other child of the group is
                                                    // skipped.
                                                    if ( xmlTraslado.Name == prefijo + StringLookup.wk(996537645) )
                                                    {
                                                        droImpuesto = NewComplementRow( StringLookup.wk(996498860), out id );
                                                        droImpuesto[ StringLookup.wk(996485817) ] = cvePago;
                                                        droImpuesto[ StringLookup.wk(996419696) ] = StringLookup.wk(996420990);

                                                        foreach ( XmlAttribute propiedad in xmlTraslado.Attributes )
                                                        {
                                                            sLocName = propiedad.Name.ToLower();
                                                            // Transfers map up to five attributes; two of them
                                                            // are handled the same way as for retentions.
                                                            if ( sLocName == StringLookup.wk(996537629) )
                                                                SetPaymentTaxName( droImpuesto, propiedad.Value );
                                                            else if ( sLocName == StringLookup.wk(996537613) )
                                                                droImpuesto[ StringLookup.wk(996417691) ] = propiedad.Value;
                                                            else if ( sLocName == StringLookup.wk(996538077) )
                                                                droImpuesto[ StringLookup.wk(996417536) ] = propiedad.Value;
                                                            else if ( sLocName == StringLookup.wk(996538059) )
                                                                droImpuesto[ StringLookup.wk(996420402) ] = propiedad.Value;
                                                            else if ( sLocName == StringLookup.wk(996538105) )
                                                                droImpuesto[ StringLookup.wk(996418014) ] = propiedad.Value;
                                                        }
                                                        droImpuesto.Table.Rows.Add( droImpuesto );
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Incremented after every payment, so each later payment of this
                                // element takes the additional-document branch.
                                numComplemento++;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure reaches the caller as a new Exception carrying only the original
                // message. Rows already added to the dataSet before the failure stay there.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Creates an unattached row for the named table and returns its id through id, computed as
        /// the current row count plus one: a table holding 4 rows yields id 5. The same id fills
        /// two columns. A timestamp and the current user's login fill two others, four columns are
        /// set to DBNull and three to fixed numbers. The row is not added, so callers must call
        /// Rows.Add themselves; two rows created from one table before either is added would
        /// receive the same id.
        /// </summary>
        private DataRow NewComplementRow( String tabla, out Int32 id )
        {
            DataTable table = dataSet.Tables[ tabla ];
            id = table.Rows.Count + 1;
            DataRow row = table.NewRow();
            row[ StringLookup.wk(996482266) ] = id;
            row[ StringLookup.wk(996471803) ] = DBNull.Value;
            row[ StringLookup.wk(996442011) ] = id;
            row[ StringLookup.wk(996471788) ] = DateTime.Now;
            row[ StringLookup.wk(996482252) ] = DBNull.Value;
            row[ StringLookup.wk(996471709) ] = gUsuario.Login;
            row[ StringLookup.wk(996482299) ] = DBNull.Value;
            row[ StringLookup.wk(996482283) ] = DBNull.Value;
            row[ StringLookup.wk(996471695) ] = 0;
            row[ StringLookup.wk(996471741) ] = 0;
            row[ StringLookup.wk(996471726) ] = 1;
            return row;
        }

        /// <summary>
        /// Copies up to five tax attributes from a node into the row, matching lowercased attribute
        /// names. Attributes it does not recognise are ignored, and any tax column without a
        /// matching attribute keeps its earlier value.
        /// </summary>
        private void SetDocumentTaxValues( DataRow row, XmlNode nodo )
        {
            String sLocName;
            foreach ( XmlAttribute propiedad in nodo.Attributes )
            {
                sLocName = propiedad.Name.ToLower();
                if ( sLocName == StringLookup.wk(996537831) )
                    row[ StringLookup.wk(996418014) ] = propiedad.Value;
                else if ( sLocName == StringLookup.wk(996537754) )
                    row[ StringLookup.wk(996417746) ] = propiedad.Value;
                else if ( sLocName == StringLookup.wk(996537737) )
                    row[ StringLookup.wk(996417536) ] = propiedad.Value;
                else if ( sLocName == StringLookup.wk(996537782) )
                    row[ StringLookup.wk(996420402) ] = propiedad.Value;
                else if ( sLocName == StringLookup.wk(996537763) )
                    row[ StringLookup.wk(996417691) ] = propiedad.Value;
            }
        }

        /// <summary>
        /// Translates a tax code into a stored name in a single column. A code matching none of the
        /// three looked-up keys leaves the column unchanged. The comparison is exact and
        /// case-sensitive, unlike the lowercased attribute-name tests elsewhere.
        /// </summary>
        private void SetPaymentTaxName( DataRow row, String clave )
        {
            if ( clave == StringLookup.wk(996421343) )
                row[ StringLookup.wk(996417746) ] = StringLookup.wk(996421323);
            else if ( clave == StringLookup.wk(996420905) )
                row[ StringLookup.wk(996417746) ] = StringLookup.wk(996438175);
            else if ( clave == StringLookup.wk(996421333) )
                row[ StringLookup.wk(996417746) ] = StringLookup.wk(996421313);
        }
    }
}
