/*
 * Turns a deserialized CFDI 4.0 voucher and the XML of its complement into rows of the loader's
 * in-memory DataSet tables. AddComprobanteRow fills one header row in Bas_CFDEncabezado and
 * returns the RowId it assigned. Its sources are the voucher object, a second DataSet holding
 * parsed Comprobante values, and the loader settings. ImportComplements walks the complement's XML
 * elements and writes one header row per matching element into Bas_CFDINominaEncabezado. It then
 * adds detail and sub-detail rows, each tied to its parent through id_cfd. Both methods number
 * rows as the target table's row count plus one and set the same audit columns, so ids stay
 * sequential as long as rows are only appended.
 */
using CFDlibSerializer.Entities.Cfd40;
using LORVAVEX.PROCNASA;
using System;
using System.Data;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Nomina 1.2

        /// <summary>
        /// Reads the payroll complement. Each element of Complemento.Any whose qualified name
        /// equals the looked-up name gets one header row, filled from known attributes of that
        /// element and of its descendant elements. After the header row is added, the method adds
        /// one detail row per matching descendant and one sub-detail row per matching direct child
        /// of each detail. The id_cfd argument is written unchanged into the header row. Elements
        /// with any other name are skipped, and a null or empty Any array produces no rows.
        /// </summary>
        private void ImportComplements(Comprobante comprobante, int id_cfd)
        {
            // Any exception is caught below and rethrown, including FormatException from the
            // numeric conversions and a missing table or column. Rows already added to the tables
            // before the failure remain in them.
            try
            {
                // A null Any array and a zero-length one both mean there are no complement
                // elements; the nested checks keep the loop from touching a null array.
                if (comprobante.Complemento.Any != null)
                {
                    if (comprobante.Complemento.Any.Length > 0)
                    {
                        foreach (XmlElement nominaNode in comprobante.Complemento.Any)
                        {
                            // XmlNode.Name is the qualified name including any namespace prefix,
                            // and == is case-sensitive, so the element must carry exactly the
                            // prefix and casing of the lookup value to be imported.
                            if (nominaNode.Name == StringLookup.wk(996417820))
                            {
                                // RowId is the table's current row count plus one: with 3 rows
                                // already added, the new header gets 4. NewRow only creates a
                                // detached row, so the count does not change until the Rows.Add
                                // further down.
                                int id = dataSet.Tables["Bas_CFDINominaEncabezado"].Rows.Count + 1;
                                DataRow drNomina = dataSet.Tables["Bas_CFDINominaEncabezado"].NewRow();

                                // Audit columns are set the same way for every table here. The
                                // creation time is local DateTime.Now and the creator is the
                                // current user's login. The row starts active, not deleted and not
                                // imported, and the GUID and modification fields stay DBNull.
                                drNomina["RowGuid"] = DBNull.Value;
                                drNomina["RowId"] = id;
                                drNomina["RowCreatedTimestamp"] = DateTime.Now;
                                drNomina["RowModifiedTimestamp"] = DBNull.Value;
                                drNomina["RowCreatedBy"] = GLOBAL.gUsuario.Login;
                                drNomina["RowModifiedBy"] = DBNull.Value;
                                drNomina["RowDeletedTimestamp"] = DBNull.Value;
                                drNomina["RowDeletedFlag"] = 0; ;
                                drNomina["RowImportedFlag"] = 0;
                                drNomina["RowActiveFlag"] = 1;
                                // The header keeps the caller's id_cfd, while its own RowId, held
                                // in id, is what the detail rows further down point back to.
                                drNomina["id_cfd"] = id_cfd;

                                #region NodoPrincipal

                                // nodoName is reused by every attribute loop in this method and
                                // always holds the lower-cased attribute name, so a lookup value
                                // compared with it can only match if it is itself lower case.
                                string nodoName;
                                foreach (XmlAttribute nominaAttr in nominaNode.Attributes)
                                {
                                    nodoName = nominaAttr.Name.ToLower();
                                    // The hash only picks a case; the string comparison inside
                                    // each case confirms the exact name, so a different name that
                                    // happens to share a hash writes nothing. Attributes with no
                                    // matching case are ignored and their columns keep the table
                                    // default.
                                    switch (HashHelper.ComputeHash(nodoName))
                                    {
                                        case 617660712:
                                            if (nodoName == StringLookup.wk(996417831))
                                                drNomina[StringLookup.wk(996532319)] = nominaAttr.Value;
                                            break;
                                        case 1138500900:
                                            if (nodoName == StringLookup.wk(996418193))
                                                drNomina[StringLookup.wk(996532233)] = nominaAttr.Value;
                                            break;
                                        case 1181855383:
                                            if (nodoName == StringLookup.wk(996418152))
                                                drNomina["Version"] = nominaAttr.Value;
                                            break;
                                        case 2547345934:
                                            if (nodoName == StringLookup.wk(996418074))
                                                drNomina[StringLookup.wk(996427628)] = nominaAttr.Value;
                                            break;
                                        // Only this case, the next-to-last one and the two decimal
                                        // totals convert their text. Every other attribute,
                                        // including TotalOtrosPagos, FechaPago and NumDiasPagados,
                                        // is stored as the raw string. Convert.ToInt32 and
                                        // Convert.ToDecimal throw on empty or non-numeric text,
                                        // which ends the whole import through the catch.
                                        // Convert.ToDecimal also reads the decimal separator of
                                        // the current culture.
                                        case 2641010044:
                                            if (nodoName == StringLookup.wk(996417855))
                                                drNomina[StringLookup.wk(996532407)] = Convert.ToInt32(nominaAttr.Value);
                                            break;
                                        case 2892451808:
                                            if (nodoName == StringLookup.wk(996418143))
                                                drNomina["TotalPercepciones"] = Convert.ToDecimal(nominaAttr.Value);
                                            break;
                                        case 3129886577:
                                            if (nodoName == StringLookup.wk(996418241))
                                                drNomina["TotalOtrosPagos"] = nominaAttr.Value;
                                            break;
                                        case 3431802127:
                                            if (nodoName == StringLookup.wk(996418167))
                                                drNomina["TotalDeducciones"] = Convert.ToDecimal(nominaAttr.Value);
                                            break;
                                        case 3694700794:
                                            if (nodoName == StringLookup.wk(996418256))
                                                drNomina["FechaFinalPago"] = nominaAttr.Value;
                                            break;
                                        case 3878232394:
                                            if (nodoName == StringLookup.wk(996418284))
                                                drNomina["FechaPago"] = nominaAttr.Value;
                                            break;
                                        case 3882419126:
                                            if (nodoName == StringLookup.wk(996418225))
                                                drNomina[StringLookup.wk(996532265)] = Convert.ToInt32(nominaAttr.Value);
                                            break;
                                        case 4194967015:
                                            if (nodoName == StringLookup.wk(996418123))
                                                drNomina["NumDiasPagados"] = nominaAttr.Value;
                                            break;
                                    }
                                }
                                #endregion

                                // GetElementsByTagName matches by qualified name anywhere below
                                // the complement element, not only among its direct children. When
                                // several elements match, each rewrites the same header columns,
                                // so the last one in document order wins.
                                foreach (XmlNode nominaEmisorNode in nominaNode.GetElementsByTagName(StringLookup.wk(996418054)))
                                {
                                    foreach (XmlAttribute nominaEmisorAttr in nominaEmisorNode.Attributes)
                                    {
                                        nodoName = nominaEmisorAttr.Name.ToLower();
                                        // Only this one attribute of the element is copied to the
                                        // header; every other attribute on it is skipped.
                                        if (nodoName == StringLookup.wk(996418099))
                                        {
                                            drNomina[StringLookup.wk(996532704)] = nominaEmisorAttr.Value;
                                        }
                                    }
                                    // ChildNodes holds direct children only, so the nested element
                                    // is read only when it sits immediately under the element
                                    // found above.
                                    foreach (XmlNode nominaEntidadEmisionNode in nominaEmisorNode.ChildNodes)
                                    {
                                        if (nominaEntidadEmisionNode.Name == StringLookup.wk(996418088))
                                        {
                                            foreach (XmlAttribute nominaEntidadEmisionAttr in nominaEntidadEmisionNode.Attributes)
                                            {
                                                nodoName = nominaEntidadEmisionAttr.Name.ToLower();
                                                // Uses the same hash-then-compare dispatch as the
                                                // main element. The ten attribute names here are the
                                                // same lookups used in the two similar blocks
                                                // further down. Each block looks up its own column
                                                // names, so the three groups of values are written
                                                // to separate columns of the one flat header row.
                                                switch (HashHelper.ComputeHash(nodoName))
                                                {
                                                    case 288623908:
                                                        if (nodoName == StringLookup.wk(996418514))
                                                            drNomina[StringLookup.wk(996532623)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 420934600:
                                                        if (nodoName == StringLookup.wk(996418446))
                                                            drNomina[StringLookup.wk(996532595)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 1836380789:
                                                        if (nodoName == StringLookup.wk(996418494))
                                                            drNomina[StringLookup.wk(996532509)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 2068076830:
                                                        if (nodoName == StringLookup.wk(996418384))
                                                            drNomina[StringLookup.wk(996532957)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 2598357239:
                                                        if (nodoName == StringLookup.wk(996418397))
                                                            drNomina[StringLookup.wk(996532528)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 2789144155:
                                                        if (nodoName == StringLookup.wk(996418502))
                                                            drNomina[StringLookup.wk(996532669)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 2811112741:
                                                        if (nodoName == StringLookup.wk(996418545))
                                                            drNomina[StringLookup.wk(996532642)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 3497160170:
                                                        if (nodoName == StringLookup.wk(996418460))
                                                            drNomina[StringLookup.wk(996532551)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 3676040813:
                                                        if (nodoName == StringLookup.wk(996418373))
                                                            drNomina[StringLookup.wk(996532940)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                    case 4073084822:
                                                        if (nodoName == StringLookup.wk(996418477))
                                                            drNomina[StringLookup.wk(996532486)] = nominaEntidadEmisionAttr.Value;
                                                        break;
                                                }
                                            }
                                        }
                                    }
                                }

                                // Each element matched here contributes up to two attributes to
                                // the header row; if more than one matches, the later element's
                                // values overwrite the earlier ones.
                                foreach (XmlNode nominaOtrosPagosNode in nominaNode.GetElementsByTagName(StringLookup.wk(996418418)))
                                {
                                    foreach (XmlAttribute nominaOtrosPagosAttr in nominaOtrosPagosNode.Attributes)
                                    {
                                        nodoName = nominaOtrosPagosAttr.Name.ToLower();
                                        // This attribute-name lookup is shared with the two blocks
                                        // below, but each block writes the value through a
                                        // different column lookup.
                                        if (nodoName == StringLookup.wk(996418330))
                                        {
                                            drNomina[StringLookup.wk(996532979)] = nominaOtrosPagosAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996418311))
                                        {
                                            drNomina[StringLookup.wk(996532885)] = nominaOtrosPagosAttr.Value;
                                        }
                                    }
                                }

                                // The nominaReceptorNode block copies two top-level attributes,
                                // then the ten attributes of its direct entity child, into its own
                                // set of columns.
                                foreach (XmlNode nominaReceptorNode in nominaNode.GetElementsByTagName(StringLookup.wk(996418352)))
                                {
                                    foreach (XmlAttribute nominaReceptorAttr in nominaReceptorNode.Attributes)
                                    {
                                        nodoName = nominaReceptorAttr.Name.ToLower();
                                        // This first comparison uses the same attribute-name
                                        // lookup as the single attribute copied in the emitter
                                        // block, but stores the value through a different column
                                        // lookup.
                                        if (nodoName == StringLookup.wk(996418099))
                                        {
                                            drNomina[StringLookup.wk(996532915)] = nominaReceptorAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996418330))
                                        {
                                            drNomina[StringLookup.wk(996532896)] = nominaReceptorAttr.Value;
                                        }
                                    }

                                    // As in the emitter block, only a direct child with the exact
                                    // qualified name is read; deeper elements of that name are not
                                    // visited here.
                                    foreach (XmlNode nominaEntidadReceptorNode in nominaReceptorNode.ChildNodes)
                                    {
                                        if (nominaEntidadReceptorNode.Name == StringLookup.wk(996418088))
                                        {
                                            foreach (XmlAttribute nominaEntidadReceptorAttr in nominaEntidadReceptorNode.Attributes)
                                            {
                                                nodoName = nominaEntidadReceptorAttr.Name.ToLower();
                                                // The case values and name lookups are identical to
                                                // the emitter block's; only the target column
                                                // lookups differ, so a change to the accepted
                                                // attribute names has to be made in all three
                                                // blocks.
                                                switch (HashHelper.ComputeHash(nodoName))
                                                {
                                                    case 288623908:
                                                        if (nodoName == StringLookup.wk(996418514))
                                                            drNomina[StringLookup.wk(996532805)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 420934600:
                                                        if (nodoName == StringLookup.wk(996418446))
                                                            drNomina[StringLookup.wk(996532769)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 1836380789:
                                                        if (nodoName == StringLookup.wk(996418494))
                                                            drNomina[StringLookup.wk(996533193)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 2068076830:
                                                        if (nodoName == StringLookup.wk(996418384))
                                                            drNomina[StringLookup.wk(996533123)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 2598357239:
                                                        if (nodoName == StringLookup.wk(996418397))
                                                            drNomina[StringLookup.wk(996533144)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 2789144155:
                                                        if (nodoName == StringLookup.wk(996418502))
                                                            drNomina[StringLookup.wk(996532849)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 2811112741:
                                                        if (nodoName == StringLookup.wk(996418545))
                                                            drNomina[StringLookup.wk(996532756)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 3497160170:
                                                        if (nodoName == StringLookup.wk(996418460))
                                                            drNomina[StringLookup.wk(996532791)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 3676040813:
                                                        if (nodoName == StringLookup.wk(996418373))
                                                            drNomina[StringLookup.wk(996533168)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                    case 4073084822:
                                                        if (nodoName == StringLookup.wk(996418477))
                                                            drNomina[StringLookup.wk(996533232)] = nominaEntidadReceptorAttr.Value;
                                                        break;
                                                }
                                            }
                                        }
                                    }
                                }

                                // The nominaTerceroNode block copies four top-level attributes,
                                // two of them with the same name lookups as the receiver block,
                                // then the same ten entity attributes into its own columns.
                                foreach (XmlNode nominaTerceroNode in nominaNode.GetElementsByTagName(StringLookup.wk(996420827)))
                                {
                                    foreach (XmlAttribute nominaTerceroAttr in nominaTerceroNode.Attributes)
                                    {
                                        nodoName = nominaTerceroAttr.Name.ToLower();
                                        if (nodoName == StringLookup.wk(996418099))
                                        {
                                            drNomina[StringLookup.wk(996533077)] = nominaTerceroAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996418330))
                                        {
                                            drNomina[StringLookup.wk(996533118)] = nominaTerceroAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996420802))
                                        {
                                            drNomina[StringLookup.wk(996533023)] = nominaTerceroAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996420856))
                                        {
                                            drNomina[StringLookup.wk(996533001)] = nominaTerceroAttr.Value;
                                        }
                                    }

                                    foreach (XmlNode nominaEntidadTerceroNode in nominaTerceroNode.ChildNodes)
                                    {
                                        // The entity child is again matched only among direct
                                        // children, by exact qualified name.
                                        if (nominaEntidadTerceroNode.Name == StringLookup.wk(996418088))
                                        {
                                            foreach (XmlAttribute nominaEntidadTerceroAttr in nominaEntidadTerceroNode.Attributes)
                                            {
                                                nodoName = nominaEntidadTerceroAttr.Name.ToLower();
                                                switch (HashHelper.ComputeHash(nodoName))
                                                {
                                                    case 288623908:
                                                        if (nodoName == StringLookup.wk(996418514))
                                                            drNomina[StringLookup.wk(996533040)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 420934600:
                                                        if (nodoName == StringLookup.wk(996418446))
                                                            drNomina[StringLookup.wk(996535484)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 1836380789:
                                                        if (nodoName == StringLookup.wk(996418494))
                                                            drNomina[StringLookup.wk(996535456)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 2068076830:
                                                        if (nodoName == StringLookup.wk(996418384))
                                                            drNomina[StringLookup.wk(996535310)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 2598357239:
                                                        if (nodoName == StringLookup.wk(996418397))
                                                            drNomina[StringLookup.wk(996535399)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 2789144155:
                                                        if (nodoName == StringLookup.wk(996418502))
                                                            drNomina[StringLookup.wk(996535512)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 2811112741:
                                                        if (nodoName == StringLookup.wk(996418545))
                                                            drNomina[StringLookup.wk(996535543)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 3497160170:
                                                        if (nodoName == StringLookup.wk(996418460))
                                                            drNomina[StringLookup.wk(996535446)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 3676040813:
                                                        if (nodoName == StringLookup.wk(996418373))
                                                            drNomina[StringLookup.wk(996535351)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                    case 4073084822:
                                                        if (nodoName == StringLookup.wk(996418477))
                                                            drNomina[StringLookup.wk(996535363)] = nominaEntidadTerceroAttr.Value;
                                                        break;
                                                }
                                            }
                                        }
                                    }
                                }

                                // The header row is added before any detail row is built. A
                                // detail's id_cfd therefore refers to a RowId already in the
                                // table. A later matching complement element also sees the higher
                                // row count and gets the next id.
                                drNomina.Table.Rows.Add(drNomina);

                                // One detail row is created for each matching descendant element;
                                // if there are none, the header row stands alone.
                                foreach (XmlNode detalleNode in nominaNode.GetElementsByTagName(StringLookup.wk(996420843)))
                                {
                                    // Detail ids follow the same count-plus-one rule on their own
                                    // table. Each detail row is added at the end of its iteration,
                                    // so only one is pending at a time: with 5 rows present, the
                                    // first detail gets 6 and, once added, the next gets 7.
                                    int idDetalle = dataSet.Tables[StringLookup.wk(996485548)].Rows.Count + 1;
                                    DataRow drDetalle = dataSet.Tables[StringLookup.wk(996485548)].NewRow();

                                    drDetalle["RowGuid"] = DBNull.Value;
                                    drDetalle["RowId"] = idDetalle;
                                    drDetalle["RowCreatedTimestamp"] = DateTime.Now;
                                    drDetalle["RowModifiedTimestamp"] = DBNull.Value;
                                    drDetalle["RowCreatedBy"] = GLOBAL.gUsuario.Login;
                                    drDetalle["RowModifiedBy"] = DBNull.Value;
                                    drDetalle["RowDeletedTimestamp"] = DBNull.Value;
                                    drDetalle["RowDeletedFlag"] = 0;
                                    drDetalle["RowImportedFlag"] = 0;
                                    drDetalle["RowActiveFlag"] = 1;
                                    // Here id_cfd receives the payroll header's RowId, not the
                                    // method's id_cfd parameter, and that value is what ties a
                                    // detail row to its header.
                                    drDetalle["id_cfd"] = id;

                                    foreach (XmlAttribute detalleAttr in detalleNode.Attributes)
                                    {
                                        nodoName = detalleAttr.Name.ToLower();
                                        // Three of these attributes are stored as text and three
                                        // go through Convert.ToDecimal, which throws on empty or
                                        // non-numeric values and stops the import.
                                        if (nodoName == StringLookup.wk(996420757))
                                        {
                                            drDetalle[StringLookup.wk(996535768)] = detalleAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996420798))
                                        {
                                            drDetalle[StringLookup.wk(996535745)] = detalleAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996420772))
                                        {
                                            drDetalle[StringLookup.wk(996535783)] = Convert.ToDecimal(detalleAttr.Value);
                                        }
                                        else if (nodoName == StringLookup.wk(996420687))
                                        {
                                            drDetalle[StringLookup.wk(996535698)] = detalleAttr.Value;
                                        }
                                        else if (nodoName == StringLookup.wk(996420732))
                                        {
                                            drDetalle[StringLookup.wk(996535743)] = Convert.ToDecimal(detalleAttr.Value);
                                        }
                                        else if (nodoName == StringLookup.wk(996420706))
                                        {
                                            drDetalle[StringLookup.wk(996535717)] = Convert.ToDecimal(detalleAttr.Value);
                                        }
                                    }

                                    // Only direct children with the matching qualified name become
                                    // sub-detail rows; other child nodes, including text and
                                    // whitespace nodes, are skipped.
                                    foreach (XmlNode subDetalleNode in detalleNode.ChildNodes)
                                    {
                                        if (subDetalleNode.Name == StringLookup.wk(996420623))
                                        {
                                            // The row is created before its id is computed; the
                                            // order of these two lines does not matter, since
                                            // NewRow leaves Rows.Count unchanged.
                                            DataRow drSubDetalle = dataSet.Tables[StringLookup.wk(996485452)].NewRow();
                                            int idSubDetalle = dataSet.Tables[StringLookup.wk(996485452)].Rows.Count + 1;

                                            drSubDetalle["RowGuid"] = DBNull.Value;
                                            drSubDetalle["RowId"] = idSubDetalle;
                                            drSubDetalle["RowCreatedTimestamp"] = DateTime.Now;
                                            drSubDetalle["RowModifiedTimestamp"] = DBNull.Value;
                                            drSubDetalle["RowCreatedBy"] = GLOBAL.gUsuario.Login;
                                            drSubDetalle["RowModifiedBy"] = DBNull.Value;
                                            drSubDetalle["RowDeletedTimestamp"] = DBNull.Value;
                                            drSubDetalle["RowDeletedFlag"] = 0;
                                            drSubDetalle["RowImportedFlag"] = 0;
                                            drSubDetalle["RowActiveFlag"] = 1;
                                            // A sub-detail's id_cfd holds its owning detail's
                                            // RowId. Sub-details are added to their table before
                                            // the owning detail row is added to its own.
                                            drSubDetalle["id_cfd"] = idDetalle;

                                            foreach (XmlAttribute subDetalleAttr in subDetalleNode.Attributes)
                                            {
                                                nodoName = subDetalleAttr.Name.ToLower();
                                                // All four sub-detail attributes are stored as raw
                                                // strings; no numeric conversion happens at this
                                                // level.
                                                if (nodoName == StringLookup.wk(996420650))
                                                {
                                                    drSubDetalle[StringLookup.wk(996535634)] = subDetalleAttr.Value;
                                                }
                                                else if (nodoName == StringLookup.wk(996421086))
                                                {
                                                    drSubDetalle[StringLookup.wk(996535622)] = subDetalleAttr.Value;
                                                }
                                                else if (nodoName == StringLookup.wk(996421073))
                                                {
                                                    drSubDetalle[StringLookup.wk(996535673)] = subDetalleAttr.Value;
                                                }
                                                else if (nodoName == StringLookup.wk(996421057))
                                                {
                                                    drSubDetalle[StringLookup.wk(996535657)] = subDetalleAttr.Value;
                                                }
                                            }
                                            drSubDetalle.Table.Rows.Add(drSubDetalle);
                                        }
                                    }
                                    // The detail row is added only after all of its sub-details,
                                    // so the following detail iteration computes the next id from
                                    // the updated count.
                                    drDetalle.Table.Rows.Add(drDetalle);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // The new exception carries only the message text; the original exception type and
                // stack trace are not passed on to the caller.
                throw new Exception(exc.Message);
            }
        }

        #endregion

        #region CFDi 4.0

        /// <summary>
        /// Builds and adds one Bas_CFDEncabezado row for a CFDI 4.0 voucher and returns the RowId
        /// it assigned. Typed values such as series, version, totals, issuer and receiver data and
        /// payment fields come from comprobante. The issue date, the stamp date and the UUID are
        /// read from the first row of tables in data. If any step throws, the row is not added and
        /// the error is rethrown with its message only.
        /// </summary>
        private int AddComprobanteRow(Comprobante comprobante, DataSet data, string Ruta)
        {
            // @decimals serves only as the index of the concepts loop further down. dblImpBase
            // first accumulates the tax total, then is reset to zero and reused for the discount
            // total.
            int columnId = 0, @decimals;
            double dblImpBase;
            try
            {
                // Uses the same count-plus-one numbering as the payroll tables: with 10 rows
                // already in the header table the new row gets RowId 11, which is also the value
                // returned.
                columnId = dataSet.Tables["Bas_CFDEncabezado"].Rows.Count + 1;
                DataRow drCFD = dataSet.Tables["Bas_CFDEncabezado"].NewRow();

                drCFD["RowGuid"] = DBNull.Value;
                drCFD["RowId"] = columnId;
                drCFD["RowCreatedTimestamp"] = DateTime.Now;
                drCFD["RowModifiedTimestamp"] = DBNull.Value;
                drCFD["RowCreatedBy"] = GLOBAL.gUsuario.Login;
                drCFD["RowModifiedBy"] = DBNull.Value;
                drCFD["RowDeletedTimestamp"] = DBNull.Value;
                drCFD["RowDeletedFlag"] = 0; ;
                drCFD["RowImportedFlag"] = 0;
                drCFD["RowActiveFlag"] = 1;
                // The id column receives the voucher's Serie; it is separate from RowId.
                drCFD["id"] = comprobante.Serie;
                drCFD["Version"] = comprobante.Version;
                // The voucher type enum is turned into its string and passed through
                // NormalizeCode; the stored result is read back below to get the grouping id.
                drCFD["TipoComprobante"] = NormalizeCode(comprobante.TipoDeComprobante.ToString());
                drCFD["Folio"] = comprobante.Folio;
                // The stored XML is whatever this.XmlContent holds when the method runs.
                drCFD["XML"] = this.XmlContent;

                // DateTime.Parse returns Kind Unspecified only when the text has no offset or Z
                // suffix. Text with an offset such as -06:00 comes back as Local, so it is parsed
                // again as a DateTimeOffset and its UTC instant is stored. Text without one is
                // stored as written, with no time zone conversion.
                var fechaCreated = DateTime.Parse(data.Tables["Comprobante"].Rows[0]["Fecha"].ToString());
                if (fechaCreated.Kind != DateTimeKind.Unspecified)
                {
                    var convertToDateTimeOffset = DateTimeOffset.Parse(data.Tables["Comprobante"].Rows[0]["Fecha"].ToString());
                    drCFD["Fecha"] = convertToDateTimeOffset.UtcDateTime;
                }
                else
                {
                    drCFD["Fecha"] = DateTime.Parse(data.Tables["Comprobante"].Rows[0]["Fecha"].ToString());
                }

                // The stamp date gets the same offset handling; it is read from the first row of
                // another table in data, through looked-up table and column names.
                fechaCreated = DateTime.Parse(data.Tables[StringLookup.wk(996417884)].Rows[0][StringLookup.wk(996417866)].ToString());
                if (fechaCreated.Kind != DateTimeKind.Unspecified)
                {
                    var convertToDateTimeOffset = DateTimeOffset.Parse(data.Tables[StringLookup.wk(996417884)].Rows[0][StringLookup.wk(996417866)].ToString());
                    drCFD["FechaTimbrado"] = convertToDateTimeOffset.UtcDateTime;
                }
                else
                {
                    drCFD["FechaTimbrado"] = DateTime.Parse(data.Tables[StringLookup.wk(996417884)].Rows[0][StringLookup.wk(996417866)].ToString());
                }

                // Both RFCs come straight from the voucher object; a missing Emisor or Receptor
                // would throw here and abort the row.
                drCFD["RfcEmisor"] = comprobante.Emisor.Rfc;
                drCFD["RfcReceptor"] = comprobante.Receptor.Rfc;

                // Money amounts are stored as double. The Descuento written here is later replaced
                // by the sum of the concept discounts.
                drCFD["SubTotal"] = Convert.ToDouble(comprobante.SubTotal);
                drCFD["Total"] = Convert.ToDouble(comprobante.Total);
                drCFD["Descuento"] = Convert.ToDouble(comprobante.Descuento);

                // The UUID is read from the data table rather than from the voucher object.
                drCFD["UUID"] = data.Tables["Comprobante"].Rows[0]["UUID"].ToString();

                // ImpuestosxPagar sums Importe over transferred taxes whose Impuesto text equals
                // one looked-up code. With two such taxes of 16 and 32 and a third of another
                // code, the stored value is 48. When Impuestos is null or has no transfers, it
                // stays 0.
                dblImpBase = 0;
                if (comprobante.Impuestos != null)
                {
                    if (comprobante.Impuestos.Traslados.Count > 0)
                    {
                        foreach (ComprobanteImpuestosTraslado ImpTraslado in comprobante.Impuestos.Traslados)
                        {
                            if (ImpTraslado.Impuesto.ToString() == StringLookup.wk(996420905)) dblImpBase += Convert.ToDouble(ImpTraslado.Importe);
                        }
                    }
                }
                drCFD["ImpuestosxPagar"] = dblImpBase;

                // Chooses the date used for fiscal year and period. TipoFecha of exactly
                // "emision", null or empty selects the issue date; any other value selects the
                // stamp date. The comparison is case-sensitive, so "Emision" also selects the
                // stamp date.
                DateTime dtFecha = string.Equals(LoaderSettings.TipoFecha, "emision") ? Convert.ToDateTime(drCFD["Fecha"]) : (string.IsNullOrEmpty(LoaderSettings.TipoFecha) ? Convert.ToDateTime(drCFD["Fecha"]) : Convert.ToDateTime(drCFD["FechaTimbrado"]));

                drCFD["NombreEmisor"] = comprobante.Emisor.Nombre;
                drCFD["NombreReceptor"] = comprobante.Receptor.Nombre;

                // Ejercicio is the chosen date's year and Periodo is GetSpanishMonthName of that
                // same date, so both switch together when TipoFecha changes.
                drCFD["Ejercicio"] = dtFecha.Year;
                drCFD["Periodo"] = this.GetSpanishMonthName(dtFecha);

                // Missing optional text fields are stored as an empty string, not DBNull.
                drCFD["Moneda"] = !string.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : string.Empty;
                // TipoCambio is written only when its text form is non-empty and parses as a
                // double; otherwise the column keeps the table's default.
                if (!string.IsNullOrEmpty(comprobante.TipoCambio.ToString()))
                {
                    if (double.TryParse(comprobante.TipoCambio.ToString(), out double tasa))
                    {
                        drCFD["TipoCambio"] = Convert.ToDouble(comprobante.TipoCambio);
                    }
                }

                drCFD["FormaPago"] = !string.IsNullOrEmpty(comprobante.FormaPago) ? comprobante.FormaPago : string.Empty;
                drCFD["MetodoPago"] = !string.IsNullOrEmpty(comprobante.MetodoPago) ? comprobante.MetodoPago : string.Empty;

                drCFD["LugarExpedicion"] = !string.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : string.Empty;
                // RfcProveedorCertificacion is filled by ClassifyRelation from the voucher and
                // data. This value and the normalized voucher type are then read back from the row
                // for GetGroupingId, so these steps must keep this order.
                drCFD["RfcProveedorCertificacion"] = this.ClassifyRelation(comprobante, data);


                String _RfcProvCertif, _tipoComprobante;
                _RfcProvCertif = drCFD["RfcProveedorCertificacion"].ToString();
                _tipoComprobante = drCFD["TipoComprobante"].ToString();

                // GetGroupingId receives the two strings read back from the row; Asignado is set
                // to true for every row built here.
                drCFD["CFDIRelacionado"] = this.GetGroupingId(_RfcProvCertif, _tipoComprobante);
                drCFD["Asignado"] = true;

                // The accumulator is reset so the discount sum below does not carry the tax total
                // computed above.
                dblImpBase = 0;

                // Concepts with a zero Descuento add nothing: discounts of 10.5, 0 and 4 give
                // 14.5, which replaces the voucher-level Descuento stored earlier.
                for (decimals = 0; decimals < comprobante.Conceptos.Count; decimals++)
                {
                    dblImpBase += comprobante.Conceptos[decimals].Descuento != 0 ? Convert.ToDouble(comprobante.Conceptos[decimals].Descuento) : 0;
                }
                drCFD["Descuento"] = dblImpBase;

                // PorImporte gets a fixed looked-up string, and ObjetoSATclave always starts at 0.
                drCFD["PorImporte"] = StringLookup.wk(996436961);
                drCFD["ObjetoSATclave"] = 0;

                // The row is added only after every column is set; an earlier exception leaves the
                // header table unchanged, because the row is still detached.
                dataSet.Tables["Bas_CFDEncabezado"].Rows.Add(drCFD);
            }
            catch (Exception ex)
            {
                // As in ImportComplements, only the message survives the rethrow; the caller does
                // not see the original exception type.
                throw new Exception(ex.Message);
            }
            // columnId is returned only when the add above succeeded, since every failure throws
            // instead of returning.
            return columnId;
        }

        #endregion
    }
}
