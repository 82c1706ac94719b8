SELECT p.Agrupacion1 AS GRUPO, g.Descripcion AS `DESCRIPCION GRUPO`, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION,
       p.Medida AS UNIDAD, p.ValorUnitario AS PRECIO, p.Exis_TeorU AS EXISTENCIA
  FROM EPRODUCTENC p
  LEFT JOIN INV_GruposENC g ON g.num_doc > 0 AND g.Clave = p.Agrupacion1
 WHERE p.num_doc > 0
 ORDER BY p.Agrupacion1, p.Clave
