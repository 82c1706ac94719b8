CREATE PROCEDURE SP_COM_DocumentoGeneralID(pNUM_DOC DECIMAL(18,6))
BEGIN
  -- Documento general de Compras num_doc = pNUM_DOC: una fila por partida con los datos del encabezado.
  SELECT h.num_doc, h.Documento, h.TipodeDocumento, h.OrdendeCompra, h.NumReqCompra, h.NumRequisicion, h.FechaDocumento,
         h.FechaEntrega, h.Estatus, h.Prioridad, h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame,
         h.Observaciones1, h.Observaciones2, h.TotalSubTotal, h.TotalIVA, h.IEPS, h.TotalGeneral, h.GranTotal,
         d.Codigo, d.Descripcion, d.Cantidad, d.PrecioUnitario, d.SubTotal, d.PorcIVA, d.ValorIVA, d.PorcIEPS, d.ValorIEPS, d.Notas
    FROM COM_DocumentoGeneralENC h
    LEFT JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
   WHERE h.num_doc = pNUM_DOC AND h.num_doc > 0
   ORDER BY d.idDet;
END
