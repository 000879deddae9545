<?xml version="1.0" encoding="UTF-8"?>
<ab:AddressBaseCollection xmlns:ab="http://namespaces.ordnancesurvey.co.uk/datasets/addressbase/1.0" xmlns:gml="http://www.opengis.net/gml/3.2">
  <ab:addressMember>
    <ab:Address gml:id="ab.10003">
      <ab:uprn>10003</ab:uprn>
      <ab:buildingNumber>9</ab:buildingNumber>
      <ab:thoroughfareName>ABBEY GREEN</ab:thoroughfareName>
      <ab:postTown>BATH</ab:postTown>
      <ab:postcode>BA1 1NW</ab:postcode>
      <ab:position><gml:Point><gml:pos>375100.5 164700.5</gml:pos></gml:Point></ab:position>
      <ab:rpc>1</ab:rpc>
      <ab:changeType>I</ab:changeType>
      <ab:lastUpdateDate>2012-02-03</ab:lastUpdateDate>
    </ab:Address>
  </ab:addressMember>
</ab:AddressBaseCollection>
