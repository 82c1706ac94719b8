CREATE PROCEDURE SP_CostoXProveedor(pFHAINI DATETIME, pFHAFIN DATETIME, pRFC VARCHAR(255), pGRP VARCHAR(255), pORDENARX VARCHAR(10), pSINMOV VARCHAR(10))
BEGIN
  -- Costo de articulos por proveedor: entradas de cada proveedor (ClaveProveedor = RFC del proveedor)
  -- entre pFHAINI y pFHAFIN por articulo, con cantidad, costo promedio e importe. pRFC y pGRP filtran
  -- (vacio = todos); pSINMOV = 'S' agrega los articulos del grupo sin entradas de proveedor.
  SELECT r.RFC, r.Proveedor AS PROVEEDOR, r.Grupo AS GRUPO, r.Clave AS CLAVE, r.Descripcion AS DESCRIPCION,
         r.Cantidad AS CANTIDAD, CASE WHEN r.Cantidad <> 0 THEN r.Importe / r.Cantidad ELSE 0 END AS `COSTO PROMEDIO`,
         r.Importe AS IMPORTE
    FROM (SELECT m.ClaveProveedor AS RFC, MAX(IFNULL(s.RazonSocial, m.NombreProveedor)) AS Proveedor, p.Agrupacion1 AS Grupo,
                 p.Clave, p.Descripcion, SUM(m.Entradas) AS Cantidad, SUM(m.Importe) AS Importe
            FROM EPRODUCTENC p
            INNER JOIN (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave AND m.Entradas > 0
            LEFT JOIN ESUPPLIERENC s ON s.num_doc > 0 AND s.RFC = m.ClaveProveedor
           WHERE p.num_doc > 0 AND IFNULL(m.ClaveProveedor, '') <> ''
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
             AND (IFNULL(pRFC, '') = '' OR m.ClaveProveedor = pRFC) AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
           GROUP BY m.ClaveProveedor, p.Agrupacion1, p.Clave, p.Descripcion
          UNION ALL
          SELECT '', '', p.Agrupacion1, p.Clave, p.Descripcion, 0, 0
            FROM EPRODUCTENC p
           WHERE IFNULL(pSINMOV, 'N') = 'S' AND p.num_doc > 0 AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
             AND NOT EXISTS (SELECT 1 FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') x WHERE x.Codigo = p.Clave AND x.Entradas > 0 AND IFNULL(x.ClaveProveedor, '') <> ''
                              AND (IFNULL(pRFC, '') = '' OR x.ClaveProveedor = pRFC)
                              AND x.FechaDocumento >= DATE(pFHAINI) AND x.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY))) r
   ORDER BY r.RFC, r.Grupo, CASE WHEN pORDENARX = 'C' THEN r.Clave ELSE r.Descripcion END;
END
