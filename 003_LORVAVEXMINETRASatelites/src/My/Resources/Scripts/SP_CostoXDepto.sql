CREATE PROCEDURE SP_CostoXDepto(pFHAINI DATETIME, pFHAFIN DATETIME, pDEP VARCHAR(255))
BEGIN
  -- Costo por departamento: lo que salio de almacen a cada departamento (ClaveDepartamen de los
  -- documentos de salida) entre pFHAINI y pFHAFIN; pDEP filtra un departamento (vacio = todos).
  SELECT m.ClaveDepartamen AS DEPARTAMENTO, MAX(IFNULL(dp.Descripcion, m.NombreDepartame)) AS `NOMBRE DEPARTAMENTO`,
         COUNT(DISTINCT m.NumDoc) AS DOCUMENTOS, SUM(m.Salidas - m.Entradas) AS CANTIDAD,
         SUM(CASE WHEN m.Salidas > 0 THEN m.Importe ELSE -m.Importe END) AS COSTO
    FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m
    LEFT JOIN INV_DepartamentosENC dp ON dp.num_doc > 0 AND dp.Clave = m.ClaveDepartamen
   WHERE IFNULL(m.ClaveDepartamen, '') NOT IN ('', '0')
     AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
     AND (IFNULL(pDEP, '') = '' OR m.ClaveDepartamen = pDEP)
   GROUP BY m.ClaveDepartamen
   ORDER BY m.ClaveDepartamen;
END
