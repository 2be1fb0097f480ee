#!/bin/bash
# Points the host names of the stand-in server (StubServer) at this machine: the WHOIS servers that
# DomainQ and domain use for com, net, org, info and cn, the zgsj API, the registrar API and the
# VIP sign-in service.
names="whois.crsnic.net whois.cnnic.net.cn whois.publicinterestregistry.net whois.afilias.info api.zgsj.com registrar.example vip.registrar.example"
grep -q "vip.registrar.example" /etc/hosts || echo "127.0.0.1 $names" >> /etc/hosts
