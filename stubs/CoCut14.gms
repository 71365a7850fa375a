Placeholder for the CoCut macro for CorelDRAW (version 14); stands in for the maker's file.
