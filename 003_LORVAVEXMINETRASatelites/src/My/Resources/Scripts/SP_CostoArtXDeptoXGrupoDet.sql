CREATE PROCEDURE SP_CostoArtXDeptoXGrupoDet(pFHAINI DATETIME, pFHAFIN DATETIME, pDEP VARCHAR(255), pGRP VARCHAR(255), pORDENARX VARCHAR(10), pDET VARCHAR(10), pSINMOV VARCHAR(10))
BEGIN
  -- Costo de articulos por departamento y grupo, detallado: con pDET = 'S' una fila por documento de
  -- salida (fecha, tipo, folio); si no, una por articulo. Filtros y pSINMOV como SP_CostoArtXDeptoXGrupo.
  SELECT r.Departamento AS DEPARTAMENTO, r.NombreDepartamento AS `NOMBRE DEPARTAMENTO`, r.Grupo AS GRUPO,
         r.Clave AS CLAVE, r.Descripcion AS DESCRIPCION, r.Fecha AS FECHA, r.Tipo AS TIPO, r.Documento AS DOCUMENTO,
         r.Cantidad AS CANTIDAD, r.Costo AS COSTO
    FROM (SELECT m.ClaveDepartamen AS Departamento, MAX(IFNULL(dp.Descripcion, m.NombreDepartame)) AS NombreDepartamento,
                 p.Agrupacion1 AS Grupo, p.Clave, p.Descripcion,
                 CASE WHEN pDET = 'S' THEN m.FechaDocumento END AS Fecha, CASE WHEN pDET = 'S' THEN m.TipoNombre END AS Tipo,
                 CASE WHEN pDET = 'S' THEN m.Documento END AS Documento,
                 SUM(m.Salidas - m.Entradas) AS Cantidad, SUM(CASE WHEN m.Salidas > 0 THEN m.Importe ELSE -m.Importe END) AS Costo
            FROM EPRODUCTENC p
            INNER JOIN (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave
            LEFT JOIN INV_DepartamentosENC dp ON dp.num_doc > 0 AND dp.Clave = m.ClaveDepartamen
           WHERE p.num_doc > 0 AND IFNULL(m.ClaveDepartamen, '') NOT IN ('', '0')
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
             AND (IFNULL(pDEP, '') = '' OR m.ClaveDepartamen = pDEP) AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
           GROUP BY m.ClaveDepartamen, p.Agrupacion1, p.Clave, p.Descripcion,
                    CASE WHEN pDET = 'S' THEN m.NumDoc END, CASE WHEN pDET = 'S' THEN m.FechaDocumento END,
                    CASE WHEN pDET = 'S' THEN m.TipoNombre END, CASE WHEN pDET = 'S' THEN m.Documento END
          UNION ALL
          SELECT '', '', p.Agrupacion1, p.Clave, p.Descripcion, NULL, NULL, NULL, 0, 0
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
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') x WHERE x.Codigo = p.Clave AND IFNULL(x.ClaveDepartamen, '') NOT IN ('', '0')
                              AND (IFNULL(pDEP, '') = '' OR x.ClaveDepartamen = pDEP)
                              AND x.FechaDocumento >= DATE(pFHAINI) AND x.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY))) r
   ORDER BY r.Departamento, r.Grupo, CASE WHEN pORDENARX = 'C' THEN r.Clave ELSE r.Descripcion END, r.Fecha;
END
