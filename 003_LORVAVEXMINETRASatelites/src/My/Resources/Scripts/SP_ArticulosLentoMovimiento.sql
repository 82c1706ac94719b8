CREATE PROCEDURE SP_ArticulosLentoMovimiento(pFHAFIN DATETIME, pNUMDIAS INT, pGRP VARCHAR(255), pORDENARX VARCHAR(10), pSINEXIS VARCHAR(10))
BEGIN
  -- Articulos de lento movimiento: los que no tienen movimientos en los pNUMDIAS dias anteriores a
  -- pFHAFIN (o ninguno nunca), con su ultimo movimiento y los dias transcurridos. pGRP filtra el grupo
  -- (vacio = todos); pSINEXIS = 'S' incluye los que no tienen existencia.
  SELECT r.Grupo AS GRUPO, r.Clave AS CLAVE, r.Descripcion AS DESCRIPCION, r.Existencia AS EXISTENCIA,
         r.UltimoMovimiento AS `ULTIMO MOVIMIENTO`, DATEDIFF(DATE(pFHAFIN), r.UltimoMovimiento) AS `DIAS SIN MOVIMIENTO`
    FROM (SELECT p.Agrupacion1 AS Grupo, p.Clave, p.Descripcion, IFNULL(p.Exis_TeorU, 0) AS Existencia,
                 MAX(m.FechaDocumento) AS UltimoMovimiento
            FROM EPRODUCTENC p
            LEFT JOIN (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           WHERE p.num_doc > 0 AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
           GROUP BY p.Agrupacion1, p.Clave, p.Descripcion, p.Exis_TeorU) r
   WHERE (r.UltimoMovimiento IS NULL OR r.UltimoMovimiento < DATE_SUB(DATE(pFHAFIN), INTERVAL IFNULL(pNUMDIAS, 0) DAY))
     AND (IFNULL(pSINEXIS, 'N') = 'S' OR r.Existencia <> 0)
   ORDER BY r.Grupo, CASE WHEN pORDENARX = 'C' THEN r.Clave ELSE r.Descripcion END;
END
