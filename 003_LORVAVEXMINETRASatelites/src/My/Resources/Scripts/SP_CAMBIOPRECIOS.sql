CREATE PROCEDURE SP_CambioPrecios(pTPO VARCHAR(10), pFHAINI DATETIME, pFHAFIN DATETIME, pGRP VARCHAR(255), pORDENARX VARCHAR(10))
BEGIN
  -- Aumento de precios: precio de entrada de cada articulo por periodo (pTPO 'M' mes, 'S' semana)
  -- entre pFHAINI y pFHAFIN, con el precio del periodo anterior y la variacion en importe y porcentaje.
  SELECT c.Clave AS CLAVE, c.Descripcion AS DESCRIPCION, c.Periodo AS PERIODO, c.Precio AS PRECIO,
         LAG(c.Precio) OVER (PARTITION BY c.Clave ORDER BY c.Periodo) AS `PRECIO ANTERIOR`,
         c.Precio - LAG(c.Precio) OVER (PARTITION BY c.Clave ORDER BY c.Periodo) AS VARIACION,
         CASE WHEN LAG(c.Precio) OVER (PARTITION BY c.Clave ORDER BY c.Periodo) > 0
              THEN (c.Precio / LAG(c.Precio) OVER (PARTITION BY c.Clave ORDER BY c.Periodo) - 1) * 100 END AS `PORCENTAJE`
    FROM (SELECT p.Clave, p.Descripcion,
                 CASE WHEN pTPO = 'S' THEN CONCAT(YEAR(m.FechaDocumento), '-S', LPAD(WEEK(m.FechaDocumento, 3), 2, '0'))
                      ELSE DATE_FORMAT(m.FechaDocumento, '%Y-%m') END AS Periodo,
                 SUM(m.Importe) / SUM(m.Entradas) AS Precio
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
           WHERE p.num_doc > 0 AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           GROUP BY p.Clave, p.Descripcion, Periodo) c
   ORDER BY CASE WHEN pORDENARX = 'C' THEN c.Clave ELSE c.Descripcion END, c.Periodo;
END
