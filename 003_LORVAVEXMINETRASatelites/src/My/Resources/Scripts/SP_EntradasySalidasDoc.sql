CREATE PROCEDURE SP_EntradasySalidasDoc(pTPODOC DECIMAL(18,6), pDOCINI DECIMAL(18,6), pDOCFIN DECIMAL(18,6))
BEGIN
  -- Entradas y salidas por documento: los documentos del tipo pTPODOC con folio (Documento) de pDOCINI
  -- a pDOCFIN (0 o vacio = sin limite) con sus partidas.
  SELECT t.Nombre AS TIPO, h.Documento AS DOCUMENTO, h.num_doc AS FOLIO, h.FechaDocumento AS FECHA, h.Estatus AS ESTATUS,
         IFNULL(NULLIF(h.ClaveProveedor, ''), h.ClaveDepartamen) AS `PROVEEDOR O DEPARTAMENTO`,
         IFNULL(NULLIF(h.NombreProveedor, ''), h.NombreDepartame) AS NOMBRE,
         d.Codigo AS CLAVE, d.Descripcion AS DESCRIPCION, d.Cantidad AS CANTIDAD, d.PrecioUnitario AS PRECIO,
         d.SubTotal AS IMPORTE, h.GranTotal AS `TOTAL DOCUMENTO`
    FROM INV_DocumentoGeneralENC h
    INNER JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
    LEFT JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0
   WHERE h.num_doc > 0 AND h.TipodeDocumento = pTPODOC
     AND (IFNULL(pDOCINI, 0) = 0 OR h.Documento >= pDOCINI) AND (IFNULL(pDOCFIN, 0) = 0 OR h.Documento <= pDOCFIN)
   ORDER BY h.Documento, h.num_doc, d.idDet;
END
