SELECT p.Agrupacion1 AS GRUPO, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION, p.Medida AS UNIDAD,
       p.Exis_TeorU AS EXISTENCIA, p.Exis_TeorC AS COSTO
  FROM EPRODUCTENC p
 WHERE p.num_doc > 0 AND IFNULL(p.Exis_TeorU, 0) < 0
 ORDER BY p.Clave
