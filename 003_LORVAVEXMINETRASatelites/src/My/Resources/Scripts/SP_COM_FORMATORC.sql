CREATE PROCEDURE SP_COM_FormatoRC(pNUM_DOC DECIMAL(18,6))
BEGIN
  -- Formato de la Requisicion de Compra num_doc = pNUM_DOC, una fila por partida con la unidad del articulo.
  SELECT h.num_doc, h.NumReqCompra, h.FechaDocumento, h.FechaEntrega, h.ClaveDepartamen, h.NombreDepartame, h.Prioridad,
         h.Estatus, h.Observaciones1, d.Codigo, IFNULL(NULLIF(d.Descripcion, ''), p.Descripcion) AS Descripcion, p.Medida,
         d.Cantidad, d.CantAutCompra, d.FolioProveedor, d.PrecioUnitario, d.Notas
    FROM COM_DocumentoGeneralENC h
    LEFT JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
    LEFT JOIN EPRODUCTENC p ON p.num_doc > 0 AND p.Clave = d.Codigo
   WHERE h.num_doc = pNUM_DOC AND h.num_doc > 0
   ORDER BY d.idDet;
END
