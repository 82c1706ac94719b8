SELECT p.Agrupacion1 AS GRUPO, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION, p.Medida AS UNIDAD,
       IFNULL(p.Exis_TeorU, 0) AS EXISTENCIA, CAST(NULL AS DECIMAL(18,6)) AS CONTEO
  FROM EPRODUCTENC p
 WHERE p.num_doc > 0 AND IFNULL(p.AfectaExistencia, 'S') <> 'N'
   AND (@ENCERO = 'S' OR IFNULL(p.Exis_TeorU, 0) <> 0)
 ORDER BY p.Agrupacion1, p.Clave
