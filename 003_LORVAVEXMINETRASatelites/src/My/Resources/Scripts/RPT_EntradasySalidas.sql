CREATE PROCEDURE usp_RPT_INV_EntradasySaludas(pTPODOC DECIMAL(18,6), pFHAINI DATETIME, pFHAFIN DATETIME)
BEGIN
  -- Entradas y salidas: los documentos del tipo pTPODOC entre pFHAINI y pFHAFIN con sus partidas.
  SELECT t.Nombre AS TIPO, h.Documento AS DOCUMENTO, h.num_doc AS FOLIO, h.FechaDocumento AS FECHA, h.Estatus AS ESTATUS,
         IFNULL(NULLIF(h.ClaveProveedor, ''), h.ClaveDepartamen) AS `PROVEEDOR O DEPARTAMENTO`,
         IFNULL(NULLIF(h.NombreProveedor, ''), h.NombreDepartame) AS NOMBRE,
         d.Codigo AS CLAVE, IFNULL(NULLIF(d.Descripcion, ''), p.Descripcion) AS DESCRIPCION, p.Medida AS UNIDAD,
         d.Cantidad AS CANTIDAD, d.PrecioUnitario AS PRECIO, d.SubTotal AS IMPORTE
    FROM INV_DocumentoGeneralENC h
    INNER JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
    LEFT JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0
    LEFT JOIN EPRODUCTENC p ON p.num_doc > 0 AND p.Clave = d.Codigo
   WHERE h.num_doc > 0 AND h.TipodeDocumento = pTPODOC
     AND h.FechaDocumento >= DATE(pFHAINI) AND h.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
   ORDER BY h.FechaDocumento, h.Documento, h.num_doc, d.idDet;
END
