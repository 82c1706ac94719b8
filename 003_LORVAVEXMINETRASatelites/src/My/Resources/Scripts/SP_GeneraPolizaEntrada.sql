CREATE PROCEDURE SP_GeneraPolizaEntrada(pFHAINI DATETIME, pFHAFIN DATETIME, pSINMOV VARCHAR(10), pUSUARIO VARCHAR(255))
BEGIN
  -- Poliza de entradas entre pFHAINI y pFHAFIN: por cada documento de entrada, cargo a la cuenta de
  -- inventario de sus articulos (CveCtaContable) y abono al proveedor por el total. pSINMOV = 'S'
  -- agrega en cero las cuentas de inventario sin movimientos. pUSUARIO queda como quien la elaboro.
  SELECT r.Fecha AS FECHA, r.Tipo AS TIPO, r.Documento AS DOCUMENTO, r.Cuenta AS CUENTA, r.Descripcion AS DESCRIPCION,
         r.Cargo AS CARGO, r.Abono AS ABONO, pUSUARIO AS USUARIO
    FROM (SELECT m.FechaDocumento AS Fecha, m.TipoNombre AS Tipo, m.Documento, m.NumDoc, 1 AS Orden,
                 IFNULL(p.CveCtaContable, '') AS Cuenta, 'INVENTARIO' AS Descripcion, SUM(m.Importe) AS Cargo, 0 AS Abono
            FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m
            INNER JOIN EPRODUCTENC p ON p.num_doc > 0 AND p.Clave = m.Codigo
           WHERE m.Entradas > 0
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           GROUP BY m.FechaDocumento, m.TipoNombre, m.Documento, m.NumDoc, p.CveCtaContable
          UNION ALL
          SELECT m.FechaDocumento, m.TipoNombre, m.Documento, m.NumDoc, 2,
                 IFNULL(MAX(s.Clave), m.ClaveProveedor), IFNULL(MAX(s.RazonSocial), MAX(m.NombreProveedor)), 0, SUM(m.Importe)
            FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m
            LEFT JOIN ESUPPLIERENC s ON s.num_doc > 0 AND s.RFC = m.ClaveProveedor
           WHERE m.Entradas > 0
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           GROUP BY m.FechaDocumento, m.TipoNombre, m.Documento, m.NumDoc, m.ClaveProveedor
          UNION ALL
          SELECT NULL, NULL, NULL, NULL, 3, c.Cuenta, 'INVENTARIO SIN MOVIMIENTOS', 0, 0
            FROM (SELECT DISTINCT IFNULL(p.CveCtaContable, '') AS Cuenta FROM EPRODUCTENC p WHERE p.num_doc > 0) c
           WHERE IFNULL(pSINMOV, 'N') = 'S'
             AND NOT EXISTS (SELECT 1 FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') x INNER JOIN EPRODUCTENC px ON px.num_doc > 0 AND px.Clave = x.Codigo
                              WHERE x.Entradas > 0 AND IFNULL(px.CveCtaContable, '') = c.Cuenta
                                AND x.FechaDocumento >= DATE(pFHAINI) AND x.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY))) r
   ORDER BY r.Orden = 3, r.Fecha, r.NumDoc, r.Orden, r.Cuenta;
END
